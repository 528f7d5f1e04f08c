''' <summary>
''' Shows a user's pending messages and records when they are shown and acknowledged, and also
''' creates and deletes messages with one receipt row per recipient. The two-argument constructor
''' loads the messages for the user and group and opens the message window only when there are any.
''' The window's Gezeigt and Quttiert events are handled here and written against the stored user
''' id. The parameterless constructor loads nothing and is used for creating and deleting messages.
''' </summary>
Public Class clsUserMessage
    Friend WithEvents MeldeFenster As cFrmUserMessage
    Private mUsersID As String = ""
    Private mGruppe As String = ""
    Private mNews As cUserMessageCol


    Friend Sub New(ByVal UsersID As String, ByVal Berechtigungsgruppe As String)
        mNews = New cUserMessageCol
        mUsersID = UsersID
        mGruppe = Berechtigungsgruppe
        mNews.GetMessages(mUsersID, mGruppe)
        If mNews.AnzNews > 0 Then ZeigeMeldungen()
    End Sub

    Friend Sub New()
    End Sub

    ' Loescht eine Meldung samt ihren Eintraegen im Quittungsbuch
    Friend Sub DeletMessage(ByVal MelID As Integer)
        Dim Sql As String
        ' Receipts are deleted before the message they point to.
        Sql = Fl.ImplantSQL("DELETE FROM UserMessageQuittung WHERE MessageID={#};", MelID)
        Con.ExecuteNQ(Sql)

        Sql = Fl.ImplantSQL("DELETE FROM UserMessage WHERE MessageID={#};", MelID)
        Con.ExecuteNQ(Sql)
    End Sub

    ' Erstellt eine neue Meldung an einen oder mehrere Benutzer
    Friend Function CreateNewMessage( _
        ByVal Message As String, _
        ByVal Ersteller As String, _
        ByVal Users As ArrayList, _
        ByVal HeadLine As String, _
        ByVal StartDatum As Date) _
        As Integer
        Dim MsgId As Integer = 0
        ' An empty text writes nothing and returns 0.
        If Message = "" Then Return MsgId
        Dim BN As String = ""
        ' Only a single recipient is stored on the message itself; with several, UsersID stays
        ' empty and only the receipts name them.
        If Users.Count = 1 Then
            BN = CStr(Users.Item(0))
        End If

        Dim Msg As New cUserMessage
        With Msg
            .Ersteller = Ersteller
            .DatumErstellt = Now
            .UsersID = BN
            .Erledigt = False
            .Message = Message
            .HeadLine = HeadLine
            .StartDatum = StartDatum
        End With
        Msg.Insert()
        MsgId = Msg.MessageID
        ' Receipts are written only when Insert assigned an id; each entry of Users gets one,
        ' duplicates included.
        If MsgId <> 0 Then
            Dim MsgQ As cUserMessageQuittung
            For Each BN In Users
                MsgQ = New cUserMessageQuittung
                With MsgQ
                    .MessageID = MsgId
                    .UsersIDZiel = BN
                End With
                MsgQ.Insert()
            Next

        End If
        Return MsgId
    End Function

    Public ReadOnly Property News() As cUserMessageCol
        Get
            Return mNews
        End Get
    End Property

    Private Sub ZeigeMeldungen()

        ' Assigned to the WithEvents field first so the Handles clauses below receive the window's
        ' events while it shows the messages.
        MeldeFenster = New cFrmUserMessage
        MeldeFenster.ShowMessage(mNews)
        MeldeFenster.Close()
        mNews.TestErledigt()

    End Sub

    Private Sub MeldeFenster_Gezeigt(ByVal MessID As Integer) Handles MeldeFenster.Gezeigt
        ' The Integer is converted to Boolean, so only id 0 is skipped.
        If MessID Then
            Dim QQ As New cUserMessageQuittung
            QQ.SetzGezeigt(MessID, mUsersID)
        End If
    End Sub

    Private Sub MeldeFenster_Quttiert(ByVal MessID As Integer) Handles MeldeFenster.Quttiert
        If MessID Then
            Dim QQ As New cUserMessageQuittung
            QQ.SetzQuittung(MessID, mUsersID)
        End If
    End Sub

    Public Sub GetUsers(ByVal Gruppe As String)


    End Sub
End Class

Public Class cUsers
    Public UsersID As String = ""
    Public Gruppe As String = ""
End Class

Public Class cUsersCol
    Inherits CollectionBase

    Private rdr As OleDb.OleDbDataReader

    Public Sub New()
        List.Clear()
        LoadUsers()
    End Sub

    Private Sub LoadUsers()

        ' Loads all user and group pairs of the current company, ordered by group.
        Dim SQLx As String = Fl.ImplantSQL("SELECT Users_ID, Usergroups_ID" & _
            " FROM UserBerechtigungen WHERE Companys_ID={$} ORDER By Usergroups_ID;", _
            Cnf.Companys_ID)
        rdr = Con.ReaderRead(SQLx)
        While rdr.Read
            Dim Usr As New cUsers
            With Fl
                Usr.UsersID = .GetString(0, rdr)
                Usr.Gruppe = .GetString(1, rdr)
            End With
            List.Add(Usr)
        End While
        Con.ReaderClos(rdr)
    End Sub

End Class
