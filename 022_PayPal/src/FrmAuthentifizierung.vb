' Shows whether a PayPal account is connected and lets the user connect it again.
' StarteAuthentifizierung fills the status label and text boxes from Config and opens the form
' modally. Button1 runs FrmBrowser and copies its tokens into Config, or clears them when no
' refresh token came back. Button4 only stores the merchant mail and closes. Config is the shared
' state, and each change is followed by Config.Speichern so that it persists.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization

Public Class FrmAuthentifizierung

    Friend Sub StarteAuthentifizierung()

        ' An empty RequestToken means not connected; Button1_Click_1 sets the same label text and
        ' colour after each attempt.
        If Config.RequestToken = "" Then
            Label17.Text = Mu.TransText("Account nicht verbunden")
            Label17.ForeColor = System.Drawing.Color.Red
            TextBox1.Text = ""
        Else
            Label17.Text = Mu.TransText("Account verbunden")
            Label17.ForeColor = System.Drawing.Color.Green
            TextBox1.Text = Config.RequestToken
        End If
        TextBox2.Text = Config.MerchantMail
        Mu.TrasWindow(Me)
        Me.ShowDialog()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click


        If TextBox2.Text = "" Then
            Mel.Message(213)
            Exit Sub
        End If

        ' Confirmation is asked if a token already exists, or if a stored, non-empty mail differs
        ' from the one entered; a result of 2 from Mel.Message aborts before anything changes.
        If Config.RequestToken <> "" Or (Config.MerchantMail <> TextBox2.Text And Config.MerchantMail <> "") Then
            If Mel.Message(214) = 2 Then
                Exit Sub
            End If
        End If

        Dim browser As New FrmBrowser
        browser.StarteBrowser()
        ' An empty RequestToken means the exchange failed or the dialog was closed early, so all
        ' stored tokens are reset; the entered mail is saved in both branches.
        If browser.RequestToken <> "" Then
            Config.RequestToken = browser.RequestToken
            Config.AccessToken = browser.AccessToken
            Config.AccessTokenDate = browser.AccessTokenDate

            Config.MerchantMail = TextBox2.Text
            Config.Speichern()
            TextBox1.Text = Config.RequestToken
            Label17.Text = Mu.TransText("Account verbunden")
            Label17.ForeColor = System.Drawing.Color.Green
            Mel.Message(215)
        Else
            Config.RequestToken = ""
            Config.AccessToken = ""
            Config.AccessTokenDate = MinDatum
            Config.MerchantMail = TextBox2.Text
            Config.Speichern()
            Label17.Text = Mu.TransText("Account nicht verbunden")
            Label17.ForeColor = System.Drawing.Color.Red
            TextBox1.Text = ""
            Mel.Message(216)
        End If
        browser.Dispose()

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Config.MerchantMail = TextBox2.Text
        Config.Speichern()
        Me.Close()
    End Sub

End Class
