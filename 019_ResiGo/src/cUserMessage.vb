' Represents one row of the UserMessage table: a message with headline, recipient, creator and
' start date. Insert and Update build SQL by passing a template and the field values to
' Fl.ImplantSQL and run it through Con, while GetDataItem reads the row back by MessageID. The two
' Temp flags exist only in memory and are never written or read by these statements. Receipts per
' recipient live separately in cUserMessageQuittung, and cUserMessageCol decides from them when a
' message counts as done.
Imports System.Data.OleDb


Public Class cUserMessage
    Private mMessageID As Integer = 0
    Private mMessage As String = ""    ' Text
    Private mUsersID As String = ""    ' Empfänger
    ''' <summary>
    ''' Both dates start at MinDatum, so a message saved without setting them is stored with that
    ''' value.
    ''' </summary>
    Private mStartDatum As DateTime = MinDatum
    Private mErsteller As String = ""  ' UserID
    Private mDatumErstellt As DateTime = MinDatum
    Private mErledigt As Boolean = False
    ''' <summary>
    ''' TempQuittung and TempAngezeigt appear in no SQL here, so they are lost on any reload from
    ''' the database.
    ''' </summary>
    Private mTempQuittung As Boolean = False
    Private mTempAngezeigt As Boolean = False
    Private mHeadLine As String = ""
    ' DB
    Private rdr As OleDbDataReader
    ''' <summary>
    ''' Column order must match the reader indexes 1 to 7 in GetDataItem, because MessageID is put
    ''' in front of this list as index 0.
    ''' </summary>
    Private FeldString As String = "Message,UsersID,Ersteller,DatumErstellt,Erledigt,HeadLine,StartDatum"

    Public Property StartDatum() As Date
        Get
            Return mStartDatum
        End Get
        Set(ByVal value As Date)
            mStartDatum = value
        End Set
    End Property

    Public Property TempAngezeigt() As Boolean
        Get
            Return mTempAngezeigt
        End Get
        Set(value As Boolean)
            mTempAngezeigt = value
        End Set
    End Property

    Public Property TempQuittung() As Boolean
        Get
            Return mTempQuittung
        End Get
        Set(value As Boolean)
            mTempQuittung = value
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

    Public Property Message() As String
        Get
            Return mMessage
        End Get
        Set(value As String)
            mMessage = value
        End Set
    End Property

    Public Property UsersID() As String
        Get
            Return mUsersID
        End Get
        Set(value As String)
            mUsersID = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Public Property Ersteller() As String
        Get
            Return mErsteller
        End Get
        Set(value As String)
            mErsteller = Fl.TeststringLen(value, 20)
        End Set
    End Property


    Public Property DatumErstellt() As Date
        Get
            Return mDatumErstellt
        End Get
        Set(value As Date)
            mDatumErstellt = value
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

    Public Property HeadLine() As String
        Get
            Return mHeadLine
        End Get
        Set(value As String)
            mHeadLine = Fl.TeststringLen(value, 100)
        End Set
    End Property

    ''' <summary>
    ''' Each placeholder is filled by position from the following arguments, and the tokens match
    ''' their types: {$} strings, {§} dates, {!} booleans, {#} integers. The key returned by
    ''' Con.ExecuteQKey becomes MessageID, so Update can find this row afterwards.
    ''' </summary>
    Sub Insert()
        Dim strInsert As String

        strInsert = "INSERT INTO UserMessage (Message,UsersID,Ersteller,DatumErstellt,Erledigt,HeadLine,StartDatum) " &
                    "VALUES({$},{$},{$},{§},{!},{$},{§});"
        strInsert = Fl.ImplantSQL(strInsert, mMessage, mUsersID, mErsteller, mDatumErstellt, mErledigt, mHeadLine, mStartDatum)
        mMessageID = Con.ExecuteQKey(strInsert)
    End Sub

    ''' <summary>
    ''' Overwrites every stored column of the row whose MessageID equals mMessageID, so that field
    ''' must hold the key from Insert or from a load before this is called.
    ''' </summary>
    Sub Update()
        Dim strUpdate As String

        strUpdate = "UPDATE UserMessage SET " &
              "Message={$}," &
              "UsersID={$}," &
              "Ersteller={$}," &
              "DatumErstellt={§}," &
              "Erledigt={!}," &
              "HeadLine={$}," &
              "StartDatum={§} " &
              "WHERE MessageID={#};"
        strUpdate = Fl.ImplantSQL(strUpdate, mMessage, mUsersID, mErsteller, mDatumErstellt, mErledigt, mHeadLine, mStartDatum, mMessageID)
        Con.ExecuteNQ(strUpdate)
    End Sub

    ''' <summary>
    ''' Reloads the fields from the row with the current mMessageID; if no row matches, every field
    ''' keeps its value. It assigns the fields directly, so the setter checks are skipped, and the
    ''' reader is closed in both cases.
    ''' </summary>
    Private Sub GetDataItem()
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT MessageID," & FeldString & " FROM UserMessage WHERE  MessageID = {#};", mMessageID)
        rdr = Con.ReaderRead(strSelect)
        If rdr.Read Then
            With Fl
                mMessageID = .GetInt(0, rdr)
                mMessage = .GetString(1, rdr)
                mUsersID = .GetString(2, rdr)
                mErsteller = .GetString(3, rdr)
                mDatumErstellt = .GetDate(4, rdr)
                mErledigt = .GetBool(5, rdr)
                mHeadLine = .GetString(6, rdr)
                mStartDatum = .GetDate(7, rdr)
            End With
        End If
        Con.ReaderClos(rdr)
    End Sub

End Class
