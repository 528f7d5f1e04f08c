''' <summary>
''' Shows a user's messages one after the other. Showing a message raises Gezeigt, the button
''' "Erledigt" raises Quttiert (the message is acknowledged); ShowMessage returns when the window is
''' closed.
''' </summary>
Friend Class cFrmUserMessage
    Inherits System.Windows.Forms.Form

    Friend Event Gezeigt(ByVal MessID As Integer)
    Friend Event Quttiert(ByVal MessID As Integer)

    Private ReadOnly lblKopf As New Label With {.Location = New Point(12, 12), .Size = New Size(440, 20)}
    Private ReadOnly txtText As New TextBox With {.Location = New Point(12, 36), .Size = New Size(440, 150), .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Private WithEvents btnErledigt As New Button With {.Location = New Point(216, 196), .Size = New Size(75, 25)}
    Private WithEvents btnWeiter As New Button With {.Location = New Point(297, 196), .Size = New Size(75, 25)}
    Private WithEvents btnSchliessen As New Button With {.Location = New Point(378, 196), .Size = New Size(75, 25)}
    ''' <summary>
    ''' Index into mNews of the message on screen, kept between 0 and AnzNews - 1 by the Weiter
    ''' enable rule and the check in btnErledigt_Click.
    ''' </summary>
    Private mNews As cUserMessageCol
    Private mPos As Integer

    Public Sub New()
        Controls.AddRange(New Control() {lblKopf, txtText, btnErledigt, btnWeiter, btnSchliessen})
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(464, 232)
    End Sub

    Friend Sub ShowMessage(ByVal News As cUserMessageCol)
        mNews = News
        Text = Mu.TransText("Nachrichten")
        btnErledigt.Text = Mu.TransText("Erledigt")
        btnWeiter.Text = Mu.TransText("Weiter")
        btnSchliessen.Text = Mu.TransText("Schließen")
        mPos = 0
        ' Zeige runs before ShowDialog, so the first message is filled in and Gezeigt is raised
        ' for it before the window appears.
        Zeige()
        ShowDialog()
    End Sub

    Private Sub Zeige()
        Dim m As cUserMessage = mNews(mPos)
        lblKopf.Text = m.DatumErstellt.ToShortDateString & "  " & m.Ersteller & ": " & m.HeadLine
        txtText.Text = m.Message
        ' Weiter is enabled only while a later message exists. With AnzNews 3 and mPos 2, 2 < 2 is
        ' false, so it is disabled on the last message.
        btnWeiter.Enabled = mPos < mNews.AnzNews - 1
        RaiseEvent Gezeigt(m.MessageID)
    End Sub

    Private Sub btnErledigt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnErledigt.Click
        ' The current message is acknowledged before moving on. On the last message the window
        ' hides instead, and hiding the modal window makes ShowDialog return.
        RaiseEvent Quttiert(mNews(mPos).MessageID)
        If mPos < mNews.AnzNews - 1 Then
            mPos += 1
            Zeige()
        Else
            Hide()
        End If
    End Sub

    Private Sub btnWeiter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnWeiter.Click
        ' There is no bound check here because the button is disabled on the last message.
        ' Skipping with Weiter raises only Gezeigt for the next message, never Quttiert.
        mPos += 1
        Zeige()
    End Sub

    Private Sub btnSchliessen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSchliessen.Click
        Hide()
    End Sub
End Class
