' Edits the live and test app credentials and the live/test mode held in Config, and saves them.
' Load copies Config into the controls with the preparation flag raised, so the mode handler stays
' quiet. Saving copies the controls back and calls Config.Speichern between opening and closing
' both connections. Confirming a mode switch clears the stored tokens and saves at once;
' cancelling puts the checkbox back.
Option Strict Off
Option Explicit On
Imports HTTPClientNS
Imports PayPal.PBPayPalStartModul
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Environment

Public Class FrmAppConfig

    ''' <summary>
    ''' True while code itself sets controls, so cbxLive_CheckedChanged neither prompts nor resets
    ''' tokens.
    ''' </summary>
    Dim iVorbereitung As Boolean = False

    Private Sub FrmAppConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        iVorbereitung = True

        tbxLiveClientID.Text = Config.AppClientID
        tbxLiveClientSecret.Text = Config.AppClientSecret
        tbxLiveAppID.Text = Config.AppID
        tbxLiveRedirectUrl.Text = Config.RedirectUrl

        tbxTestClientID.Text = Config.TestAppClientID
        tbxTestClientSecret.Text = Config.TestAppClientSecret
        tbxTestAppID.Text = Config.TestAppID
        tbxTestRedirectUrl.Text = Config.TestRedirectUrl

        cbxLive.Checked = Config.Live

        iVorbereitung = False
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        Config.TestAppClientID = tbxTestClientID.Text
        Config.TestAppClientSecret = tbxTestClientSecret.Text
        Config.TestAppID = tbxTestAppID.Text
        Config.TestRedirectUrl = tbxTestRedirectUrl.Text


        Config.AppClientID = tbxLiveClientID.Text
        Config.AppClientSecret = tbxLiveClientSecret.Text
        Config.AppID = tbxLiveAppID.Text
        Config.RedirectUrl = tbxLiveRedirectUrl.Text
        Config.Live = cbxLive.Checked

        ' Both connections stay open until the message box is closed, since MessageBox.Show
        ' blocks.
        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()

        Config.Speichern()

        MessageBox.Show("Einstellungen gespeichert")

        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()

    End Sub

    Private Sub tbxTestClientID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxTestClientID.TextChanged
        ' Each edit replaces the app ID with the client ID text.
        tbxTestAppID.Text = tbxTestClientID.Text
    End Sub

    Private Sub tbxLiveClientID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxLiveClientID.TextChanged
        tbxLiveAppID.Text = tbxLiveClientID.Text
    End Sub

    Private Sub cbxLive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxLive.CheckedChanged
        If Not iVorbereitung Then
            ' Only a result of 1 counts as confirming the switch.
            If (Mel.Message("Soll der Accountmodus wirklich gewechselt werden? Nach einem Moduswechsel muss der Paypal-Account neu authentifiziert werden", "Modus wechseln", "Moduswechsel", "OK", "Abbrechen") = 1) Then

                pp.ConDB.OpenConnection()
                pp.ConSys.OpenConnection()

                Config.RequestToken = ""
                Config.AccessToken = ""
                ' Tokens and their date are reset and saved right away, without waiting for
                ' btnSpeichern.
                Config.AccessTokenDate = MinDatum
                Config.Speichern()

                pp.ConDB.CloseConnection()
                pp.ConSys.CloseConnection()
            Else
                ' Reverting Checked raises this event again; the flag keeps that second call from
                ' prompting.
                iVorbereitung = True
                cbxLive.Checked = Not cbxLive.Checked
                iVorbereitung = False
            End If
        End If
    End Sub

End Class
