''' <summary>The control that had the focus before it moved, for CFrmBLPGastinfo.FocusChanged.</summary>
Public Class FocusChangedArg
    Inherits EventArgs

    Public ReadOnly Property Control As Control

    Public Sub New(ByVal ctrl As Control)
        Control = ctrl
    End Sub
End Class

''' <summary>Raised by CFrmBLPGastinfo with itself when the room plan's markings are to be removed.</summary>
Public Delegate Sub KillMarkierungEventHandler(ByVal Obj As Object)

Partial Friend Class CFrmBLPGastinfo

    ''' <summary>As the designer makes it, then the helpers Initialisierung and the checks use, and Initialisierung itself.</summary>
    Public Sub New()
        InitializeComponent()
        ' Controls named _<n>... belong to version n and up: hidden below the licensed version.
        Call New ClsBusinesLizenz().VersionsTest(Controls)
        ReDim Texte(18)
        Plz = New FrmPlzOrt
        BrAnr = New ClsBriefAnrede
        cZT = New ClsReservZimmerTest
        cKAT = New ClsReservKategorieTest
        cSperr = New ClsSatzsperre
        Initialisierung()
    End Sub

    ' Re-entry guards of the toolbar, the plausibility check and the search.
    Private ij, ik, il, im As Boolean

    ''' <summary>Closing (WM_CLOSE): the checks stay quiet while Mono validates every field, as FrmReservKomplex.WndProc.</summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg <> &H10 Then
            MyBase.WndProc(m)
            Exit Sub
        End If
        Vorbereitung = True
        MyBase.WndProc(m)
        Vorbereitung = False
    End Sub

End Class

Partial Friend Class CFrmBLPGastinfo

    ''' <summary>Message numbers (table Message) the guest window names.</summary>
    Private Enum MessageID
        messageGastGespeichert = 243
    End Enum

    ''' <summary>Locks the guest's reservation for this workstation (key Cnf.CID and reservation number), as FrmReservKomplex does.</summary>
    Private Function SatztSperren() As Boolean
        Dim ssatz As String = Cnf.CID + cGs.ReservierungsNr
        If cSperr.DarfIch("RESERV", "TOTAL", ssatz, True) = True Then
            mSperrReservierung = ssatz
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>Releases the lock SatztSperren took; a second call does nothing.</summary>
    Private Sub SatzFreigeben()
        Static locked As Boolean
        If Not locked Then
            locked = True
            If mSperrReservierung <> "" Then
                cSperr.Freigeben("RESERV", "TOTAL", mSperrReservierung)
                mSperrReservierung = ""
            End If
            locked = False
        End If
    End Sub

    ''' <summary>Shows whether the guest has a discount (then the fixed prices can't be typed), as in FrmReservKomplex.</summary>
    Private Sub RabattText()
        If unRabattGast.Value = 0.0 Then
            IsRabatt = False
            lblRabatt.ForeColor = Drawing.Color.Green
            lblRabatt.Text = Texte(14)
            unEpreis1.Enabled = True
            unEpreis2.Enabled = True
            unEpreis3.Enabled = True
            unEpreis4.Enabled = True
        Else
            IsRabatt = True
            lblRabatt.ForeColor = Drawing.Color.Red
            lblRabatt.Text = Texte(13).Replace("XXX", unRabattGast.Text)
            unEpreis1.Enabled = False
            unEpreis2.Enabled = False
            unEpreis3.Enabled = False
            unEpreis4.Enabled = False
        End If
    End Sub

    ''' <summary>A value that does not fit its field's format (message 59 with the format), as in FrmStmCompany.</summary>
    Private Sub TextError(ByVal ErrTextBox As System.Windows.Forms.TextBox, ByVal FormatString As String)
        Mel.Variablele_1 = FormatString
        Mel.Message(59)
    End Sub

    ''' <summary>
    ''' Cancels the guest's stay (toolbar "storno") after message 31, as FrmReservKomplex.Storno does with
    ''' its answers; done, the window closes like check-in and check-out do.
    ''' </summary>
    Private Sub Storno()
        If cGs.Checkin Then Exit Sub
        Mel.Variablele_1 = cGs.Kurzname
        If Mel.Message(31) <> MessageReturn.YES Then Exit Sub
        Select Case cGs.Storno("")
            Case 0
                RaiseEvent KillMarkierung(Me)
                SatzFreigeben()
                Me.Visible = False
                DatenGeaendert()
                cGs = Nothing
                Cursor.Current = Cursors.Default
            Case 1 : Mel.Message(32)
            Case 2 : Mel.Message(112)
            Case 3 : Mel.Message(206)
        End Select
    End Sub

    ''' <summary>The tab "Konten": a double click opens the account (the node's Tag is its GastID, as LadeGastdatenAusKlasse fills the tree).</summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreeView1.DoubleClick
        If TreeView1.SelectedNode IsNot Nothing Then KontenBearbeiten(CInt(TreeView1.SelectedNode.Tag))
    End Sub

    ''' <summary>"Adresse in Stammdaten speichern".</summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        GastInStammSpeichern()
    End Sub

End Class
