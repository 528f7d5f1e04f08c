' Represents one recipient's receipt for a message in UserMessageQuittung, recording when it was
' shown and when it was acknowledged. SetzGezeigt and SetzQuittung work as an insert-or-update:
' they look up the receipt for the user and message, reload it into this instance and change only
' their own two fields, or else fill this instance and insert a new row. Insert and Update build
' their SQL with Fl.ImplantSQL, and GetDataItem loads by ID. The Erledigt flag set here is what
' cUserMessageCol.TestErledigt counts.
Imports System.Data.OleDb

Public Class cUserMessageQuittung
    Private mID As Integer = 0
    Private mMessageID As Integer = 0
    Private mUsersIDZiel As String = ""
    ''' <summary>
    ''' MinDatum marks a receipt not yet shown or not yet acknowledged.
    ''' </summary>
    Private mDatumAngezeigt As DateTime = MinDatum
    Private mDatumQuittung As DateTime = MinDatum
    Private mAngezeigt As Boolean = False
    Private mErledigt As Boolean = False
    ' DB
    Private rdr As OleDbDataReader
    Private FeldString As String = "MessageID,UsersIDZiel,DatumAngezeigt,DatumQuittung,Angezeigt,Erledigt"

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(value As Integer)
            mID = value
        End Set
    End Property
    Public Property MessageID() As Integer
        Get
            Return mMessageID
        End Get
        Set(value As Integer)
            mMessageID = value
        End Set
    End Property

    Public Property UsersIDZiel() As String
        Get
            Return mUsersIDZiel
        End Get
        Set(value As String)
            mUsersIDZiel = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Public Property DatumAngezeigt() As DateTime
        Get
            Return mDatumAngezeigt
        End Get
        Set(value As DateTime)
            mDatumAngezeigt = value
        End Set
    End Property

    Public Property DatumQuittung() As DateTime
        Get
            Return mDatumQuittung
        End Get
        Set(value As DateTime)
            mDatumQuittung = value
        End Set
    End Property

    Public Property Angezeigt() As Boolean
        Get
            Return mAngezeigt
        End Get
        Set(value As Boolean)
            mAngezeigt = value
        End Set
    End Property

    Public Property Erledigt() As Boolean
        Get
            Return mErledigt
        End Get
        Set(value As Boolean)
            mErledigt = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the new key in mID so a later Update on this instance targets the inserted row.
    ''' </summary>
    Public Sub Insert()
        Dim strInsert As String

        strInsert = "INSERT INTO UserMessageQuittung (MessageID,UsersIDZiel,DatumAngezeigt,DatumQuittung,Angezeigt,Erledigt) " &
                     "VALUES({#},{$},{§},{§},{!},{!});"
        strInsert = Fl.ImplantSQL(strInsert, mMessageID, mUsersIDZiel, mDatumAngezeigt, mDatumQuittung, mAngezeigt, mErledigt)
        mID = Con.ExecuteQKey(strInsert)
    End Sub

    ''' <summary>
    ''' Rewrites every column of the row selected by mID, so the other fields must first be loaded,
    ''' as the Setz methods do through GetDataItem.
    ''' </summary>
    Private Sub Update()
        Dim strUpdate As String

        strUpdate = "UPDATE UserMessageQuittung SET " &
             "MessageID={#}," &
             "UsersIDZiel={$}," &
             "DatumAngezeigt={§}," &
             "DatumQuittung={§}," &
             "Angezeigt={!}," &
             "Erledigt={!} " &
             "WHERE ID={#};"
        strUpdate = Fl.ImplantSQL(strUpdate, mMessageID, mUsersIDZiel, mDatumAngezeigt, mDatumQuittung, mAngezeigt, mErledigt, mID)
        Con.ExecuteNQ(strUpdate)
    End Sub

    ''' <summary>
    ''' Fills all fields from the row with this ID; if none matches, the fields keep their previous
    ''' values.
    ''' </summary>
    Private Sub GetDataItem(ID As Integer)
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT ID," & FeldString & " FROM UserMessageQuittung WHERE ID={#};", ID)
        rdr = Con.ReaderRead(strSelect)
        If rdr.Read Then
            With Fl
                mID = .GetInt(0, rdr)
                mMessageID = .GetInt(1, rdr)
                mUsersIDZiel = .GetString(2, rdr)
                mDatumAngezeigt = .GetDate(3, rdr)
                mDatumQuittung = .GetDate(4, rdr)
                mAngezeigt = .GetBool(5, rdr)
                mErledigt = .GetBool(6, rdr)
            End With
        End If
        Con.ReaderClos(rdr)
    End Sub

    ''' <summary>
    ''' A result of 0 is taken as no existing receipt for this user and message. Reloading the found
    ''' row first keeps its acknowledgement fields unchanged when Update rewrites the whole row.
    ''' </summary>
    Public Sub SetzGezeigt(MessageID As Integer, UsersID As String)
        Dim strSelect As String
        Dim IniID As Integer = 0

        strSelect = Fl.ImplantSQL("SELECT id FROM UserMessageQuittung WHERE UsersIDZiel={$} AND MessageID={#};", UsersID, MessageID)
        IniID = Con.ExecuteSCInt(strSelect)
        If IniID <> 0 Then
            GetDataItem(IniID)
            mDatumAngezeigt = Now
            mAngezeigt = True
            Update()
        Else
            ' Columns not set here are inserted with the instance's current values, so a fresh
            ' instance stores DatumQuittung as MinDatum and Erledigt as False.
            mMessageID = MessageID
            mUsersIDZiel = UsersID
            mDatumAngezeigt = Now
            mAngezeigt = True
            Insert()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as SetzGezeigt, but sets the acknowledgement date and Erledigt, which lets
    ''' TestErledigt close the message once every receipt is done.
    ''' </summary>
    Public Sub SetzQuittung(MessageID As Integer, UsersID As String)
        Dim strSelect As String
        Dim IniID As Integer = 0

        strSelect = Fl.ImplantSQL("SELECT id FROM UserMessageQuittung WHERE UsersIDZiel={$} AND MessageID={#};", UsersID, MessageID)
        IniID = Con.ExecuteSCInt(strSelect)
        If IniID <> 0 Then
            GetDataItem(IniID)
            mDatumQuittung = Now
            mErledigt = True
            Update()
        Else
            mMessageID = MessageID
            mUsersIDZiel = UsersID
            mDatumQuittung = Now
            mErledigt = True
            Insert()
        End If
    End Sub

End Class
