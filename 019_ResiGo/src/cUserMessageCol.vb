' Loads cUserMessage objects into a CollectionBase list in several ways: all messages, only open
' or only done ones, or the open ones meant for one user. GetMessages clears the list and first
' asks the database whether any open message exists at all, then collects the user's message IDs
' through an inner join with UserMessageQuittung before loading each message. All loaders share
' the rdr field and read columns in FeldString order. TestErledigt writes back a message as done
' once no open receipt remains for it.
Imports System.Data.OleDb
Public Class cUserMessageCol
    Inherits CollectionBase

    Private rdr As OleDbDataReader
    Private FeldString As String = "MessageID,Message,UsersID,Ersteller,DatumErstellt,Erledigt,HeadLine,StartDatum"

    Private cItem As cUserMessage

    Public Sub New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Only this entry point clears the list; the Lade... loaders append to whatever it already
    ''' holds.
    ''' </summary>
    Public Sub GetMessages(UsersID As String, Gruppe As String)

        List.Clear()
        ' The count ignores the user, so it only skips the join query when no open message exists
        ' at all.
        If IsMessageVorhanden() Then
            GetMessage(UsersID)
        End If

    End Sub


    Function AnzNews() As Integer
        AnzNews = List.Count
    End Function


    ''' <summary>
    ''' Collects the IDs first and closes the reader before loading, because LadeMessageInListe
    ''' reuses the shared rdr field and would otherwise replace the reader still being read. Only
    ''' receipts for this user that are not done and whose message StartDatum is at or before Now
    ''' qualify, so a message starting tomorrow stays hidden until then.
    ''' </summary>
    Private Sub GetMessage(UsersID As String)
        Dim strSelect As String
        Dim MeID As Integer

        Dim MessageIDs As New ArrayList()

        strSelect = "SELECT UserMessageQuittung.MessageID FROM UserMessage INNER JOIN UserMessageQuittung ON UserMessage.MessageID = UserMessageQuittung.MessageID" &
                    " WHERE UserMessageQuittung.UsersIDZiel ={$}" &
                    " AND UserMessageQuittung.Erledigt={!} AND UserMessage.StartDatum<={§};"
        strSelect = Fl.ImplantSQL(strSelect, UsersID, False, Now)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            MessageIDs.Add(Fl.GetInt(0, rdr))
        End While
        Con.ReaderClos(rdr)
        For Each MeID In MessageIDs
            LadeMessageInListe(MeID)
        Next

    End Sub

    ''' <summary>
    ''' Appends each row found for the ID; a matching ID normally adds exactly one item and a
    ''' missing one adds none.
    ''' </summary>
    Private Sub LadeMessageInListe(Meid As Integer)
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT " & FeldString & " FROM UserMessage WHERE  MessageID={#};", Meid)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            cItem = New cUserMessage
            With Fl
                cItem.MessageID = .GetInt(0, rdr)
                cItem.Message = .GetString(1, rdr)
                cItem.UsersID = .GetString(2, rdr)
                cItem.Ersteller = .GetString(3, rdr)
                cItem.DatumErstellt = .GetDate(4, rdr)
                cItem.Erledigt = .GetBool(5, rdr)
                cItem.HeadLine = .GetString(6, rdr)
                cItem.StartDatum = .GetDate(7, rdr)
            End With
            Me.List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub


    ''' <summary>
    ''' Adds the open messages ordered by DatumErstellt ascending; items go through the setters, so
    ''' the strings are checked by Fl.TeststringLen.
    ''' </summary>
    Sub LadeUnerledigteMessage()
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT " & FeldString & " FROM UserMessage WHERE  Erledigt={!} Order BY DatumErstellt;", False)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            cItem = New cUserMessage
            With Fl
                cItem.MessageID = .GetInt(0, rdr)
                cItem.Message = .GetString(1, rdr)
                cItem.UsersID = .GetString(2, rdr)
                cItem.Ersteller = .GetString(3, rdr)
                cItem.DatumErstellt = .GetDate(4, rdr)
                cItem.Erledigt = .GetBool(5, rdr)
                cItem.HeadLine = .GetString(6, rdr)
                cItem.StartDatum = .GetDate(7, rdr)
            End With
            Me.List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub

    Sub LadeErledigteMessage()
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT " & FeldString & " FROM UserMessage WHERE  Erledigt={!} Order BY DatumErstellt;", True)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            cItem = New cUserMessage
            With Fl
                cItem.MessageID = .GetInt(0, rdr)
                cItem.Message = .GetString(1, rdr)
                cItem.UsersID = .GetString(2, rdr)
                cItem.Ersteller = .GetString(3, rdr)
                cItem.DatumErstellt = .GetDate(4, rdr)
                cItem.Erledigt = .GetBool(5, rdr)
                cItem.HeadLine = .GetString(6, rdr)
                cItem.StartDatum = .GetDate(7, rdr)
            End With
            Me.List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub

    Sub LadeAlleMessage()
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT " & FeldString & " FROM UserMessage Order BY DatumErstellt;", True)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            cItem = New cUserMessage
            With Fl
                cItem.MessageID = .GetInt(0, rdr)
                cItem.Message = .GetString(1, rdr)
                cItem.UsersID = .GetString(2, rdr)
                cItem.Ersteller = .GetString(3, rdr)
                cItem.DatumErstellt = .GetDate(4, rdr)
                cItem.Erledigt = .GetBool(5, rdr)
                cItem.HeadLine = .GetString(6, rdr)
                cItem.StartDatum = .GetDate(7, rdr)
            End With
            Me.List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub


    ''' <summary>
    ''' Returns True when at least one message in the whole table still has Erledigt False.
    ''' </summary>
    Private Function IsMessageVorhanden() As Boolean
        Dim strSelect As String
        Dim Value As Integer

        IsMessageVorhanden = False
        strSelect = Fl.ImplantSQL( _
                  "Select Count(MessageID) FROM Usermessage WHERE Erledigt ={!};", False)
        Value = Con.ExecuteSCInt(strSelect)
        If Value > 0 Then
            IsMessageVorhanden = True
        End If
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As cUserMessage
        Get
            Return CType(List.Item(Index), cUserMessage)
        End Get
    End Property

    ''' <summary>
    ''' For each loaded message, counts its receipts that are still open; with three receipts of
    ''' which two are done the count is 1 and nothing changes. At 0 the message is marked done and
    ''' fully rewritten through Update, which also happens for a message with no receipts at all.
    ''' </summary>
    Public Sub TestErledigt()
        Dim cItem As cUserMessage
        Dim strSelect As String

        For Each cItem In List
            strSelect = "SELECT Count(ID) AS X FROM UserMessageQuittung WHERE Erledigt={!} AND MessageID ={#};"
            strSelect = Fl.ImplantSQL(strSelect, False, cItem.MessageID)
            If Con.ExecuteSCInt(strSelect) = 0 Then
                cItem.Erledigt = True
                cItem.Update()
            End If
        Next
    End Sub


End Class
