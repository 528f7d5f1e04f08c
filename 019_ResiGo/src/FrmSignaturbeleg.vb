''' <summary>
''' Makes a signed receipt of the signature unit (start, end, zero, monthly, yearly or collective
''' receipt) from an account: the account's bill is saved as a zero receipt carrying the receipt's
''' name, which signs it; with Drucken it is then printed with the first bill layout.
''' SignatureAusfall tells whether the signature unit failed.
''' </summary>
Friend Class FrmSignaturbeleg
    Inherits System.Windows.Forms.Form

    Private ReadOnly mNullBeleg As Boolean
    Private ReadOnly mDrucken As Boolean
    Private mSignatureAusfall As Boolean = False
    Private ReadOnly lblText As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Friend Sub New(ByVal NullBeleg As Boolean, ByVal Drucken As Boolean)
        mNullBeleg = NullBeleg
        mDrucken = Drucken
        Controls.Add(lblText)
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(340, 80)
    End Sub

    Friend ReadOnly Property SignatureAusfall() As Boolean
        Get
            Return mSignatureAusfall
        End Get
    End Property

    ''' <summary>Returns the new bill's number, or "" when no bill was made.</summary>
    Friend Function StarteRechnung(ByVal KontoNr As Integer, ByVal Sofort As Boolean, ByVal Beleg As String) As String
        If Not Sofort AndAlso Mel.Message(Mu.TransText(Beleg) & "?", "", Text, Mu.TransText("Ja"), Mu.TransText("Nein")) <> MessageReturn.YES Then
            Return ""
        End If
        lblText.Text = Mu.TransText("Signatur wird erstellt") & vbCrLf & Beleg
        Text = Beleg
        Show()
        Refresh()
        Dim Rechnung As New ClsBill(KontoNr)
        Try
            With Rechnung
                .NullBeleg = mNullBeleg
                .Zusatztext = Beleg
                .SaveRechnung(False, Not mDrucken)
                mSignatureAusfall = .SignaturAusfall
            End With
            If mDrucken Then
                Dim Layouts As ArrayList = New ClsPrintParm().LoadDocuNamen(drDocumentenTypen.Rechnung)
                If Layouts.Count > 0 Then Rechnung.PrintBill(CType(Layouts(0), Dokumente).FullName, False)
            End If
        Finally
            Hide()
        End Try
        Return Rechnung.BillNr
    End Function
End Class
