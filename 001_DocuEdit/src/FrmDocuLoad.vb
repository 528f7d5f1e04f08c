' A modal dialog lets the user pick a stored print template by document type, nation and language,
' and it returns the template's full path. StarteForm seeds the nation and language from globals,
' shows the form and returns the path stored by the time the form is hidden. Each change of type,
' nation, language text or the all-languages box rebuilds the list from the PrD00*.DAT files in
' iAppPfad. Choosing a row stores its path and description, and the cancel button clears the path.
Imports System.IO
Imports cDruckDocument
Public Class FrmDocuLoad
    Inherits System.Windows.Forms.Form

    Private mDateiName As String = ""
    Private mSpracheKurz As String = ""
    Private mNationKurz As String = ""
    Private mDocumentenTyp As drDocumentenTypen = drDocumentenTypen.Rechnung
    Private mService As Boolean
    Private mBeschreibung As String = ""
    ''' <summary>
    ''' ShowDialog returns once either button sets Visible to False, so the result is the path
    ''' stored by BestimmeDokument, or "" after cancel or when no row was selected.
    ''' </summary>
    Public Function StarteForm(ByVal service As Boolean) As String
        mSpracheKurz = mSprache
        mNationKurz = mNation
        mService = service
        lblNationKurz.Text = mNation
        tbSprache.Text = mSprache
        Me.ShowDialog()
        Return mDateiName
    End Function

    Private Sub FrmDocuLoad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mNat As clsNation = Nothing
        With Me.ListView1
            .CheckBoxes = False
            .MultiSelect = False
            .HideSelection = True
            .FullRowSelect = True
            .View = View.Details
            .LabelEdit = False
            .Columns.Clear()
            .Columns.Add("Beschreibung", .Width - 5, HorizontalAlignment.Left)
        End With
        With Me.cbNation
            .BeginUpdate()
            .Items.Clear()
            ' The entry whose ShortName equals Cnf.NationKurzzeichen is remembered. Selecting it
            ' afterwards raises cbNation_SelectedIndexChanged, which sets mNationKurz and fills
            ' the list.
            For Each nat As clsNation In Cnf.Nationen
                .Items.Add(nat)
                If nat.ShortName = Cnf.NationKurzzeichen Then
                    mNat = nat
                End If
            Next
            .EndUpdate()
        End With
        If Not mNat Is Nothing Then
            cbNation.SelectedItem = mNat
            Me.lblNationKurz.Text = mNat.ShortName
        End If
        If mService Then
            Me.pnlService.Visible = True
            Me.lblSprache.Visible = True
            Me.tbSprache.Visible = True
        Else
            Me.pnlService.Visible = False
            Me.lblSprache.Visible = False
            Me.tbSprache.Visible = False
        End If
        ' Translated names for enum values 0 to 6 are added in order, so a combo index equals its
        ' enum value. cbbDocuTyp_SelectedIndexChanged relies on this when it assigns SelectedIndex
        ' directly.
        Dim ia = 0
        Do
            Dim ttxt = CType(ia, drDocumentenTypen).ToString
            cbbDocuTyp.Items.Add(Mu.TransText(ttxt))
            ia += 1
        Loop While ia < 7
        ' Setting index 0 raises the change handler, so the list is built for the first type even
        ' when no nation matched.
        cbbDocuTyp.SelectedIndex = 0
        Mu.TrasWindow(Me)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        BestimmeDokument()
        Me.Visible = False
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mDateiName = ""
        Me.Visible = False
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        BestimmeDokument()
    End Sub
    Private Sub BestimmeDokument()
        If Me.ListView1.SelectedItems.Count > 0 Then
            ' Tag holds the full file path that MachListView attached to the row.
            mDateiName = ListView1.SelectedItems(0).Tag
            mBeschreibung = ListView1.SelectedItems(0).Text
        End If
    End Sub
    Friend ReadOnly Property Beschreibung As String
        Get
            Return mBeschreibung
        End Get
    End Property
    Friend ReadOnly Property DocumentenTyp As drDocumentenTypen
        Get
            Return mDocumentenTyp
        End Get
    End Property
    Friend ReadOnly Property NationKurz As String
        Get
            ' These properties read the controls, so they return what is currently displayed, not
            ' the values passed to StarteForm.
            Return lblNationKurz.Text
        End Get
    End Property
    Friend ReadOnly Property SpracheKurz As String
        Get
            Return tbSprache.Text
        End Get
    End Property

    Private Sub cbbDocuTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbbDocuTyp.SelectedIndexChanged
        mDocumentenTyp = cbbDocuTyp.SelectedIndex
        MachListView()
    End Sub

    Private Sub cbNation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbNation.SelectedIndexChanged
        mNationKurz = CType(cbNation.SelectedItem, clsNation).ShortName
        Me.lblNationKurz.Text = mNationKurz
        MachListView()
    End Sub

    Private Sub cbAlleSprachen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAlleSprachen.CheckedChanged
        MachListView()
    End Sub
    Private Sub MachListView()
        Dim ssplit() As String
        ListView1.Items.Clear()
        Dim infodir As New IO.DirectoryInfo(iAppPfad)
        Dim ifi As IO.FileInfo
        ' Splitting into at most 5 parts keeps any hyphens inside the description. For
        ' "PrD00-3-DE-DE-Invoice A.DAT" the parts are type "3", nation "DE", language "DE" and
        ' "Invoice A.DAT". The last part loses its last 4 characters, so the row shows "Invoice
        ' A".
        For Each ifi In infodir.GetFiles("PrD00*.DAT")
            ssplit = ifi.Name.Split(New Char() {CChar("-")}, 5)
            If ssplit(1) = CInt(mDocumentenTyp).ToString Then
                If ssplit(2) = mNationKurz And (cbAlleSprachen.Checked OrElse ssplit(3) = mSpracheKurz) Then
                    ' Only names with text left after removing the 4-character extension get a
                    ' row.
                    If ssplit(4).Length > 4 Then
                        Dim mI = ListView1.Items.Add(ssplit(4).Substring(0, ssplit(4).Length - 4))
                        mI.Tag = ifi.FullName
                    End If
                End If
            End If
        Next
        ' First fallback: when nothing matched, the nation is ignored and only the type and the
        ' language must match.
        If ListView1.Items.Count < 1 Then
            For Each ifi In infodir.GetFiles("PrD00*.DAT")
                ssplit = ifi.Name.Split(New Char() {CChar("-")}, 5)
                If ssplit(1) = CInt(mDocumentenTyp).ToString Then
                    If ssplit(3) = mSpracheKurz Then
                        If ssplit(4).Length > 4 Then
                            Dim mI = ListView1.Items.Add(ssplit(4).Substring(0, ssplit(4).Length - 4))
                            mI.Tag = ifi.FullName
                        End If
                    End If
                End If
            Next
        End If
        ' Second fallback: templates of the chosen type for nation "US" and language "EN".
        If ListView1.Items.Count < 1 Then
            For Each ifi In infodir.GetFiles("PrD00*.DAT")
                ssplit = ifi.Name.Split(New Char() {CChar("-")}, 5)
                If ssplit(1) = CInt(mDocumentenTyp).ToString Then
                    If ssplit(2) = "US" And ssplit(3) = "EN" Then
                        If ssplit(4).Length > 4 Then
                            Dim mI = ListView1.Items.Add(ssplit(4).Substring(0, ssplit(4).Length - 4))
                            mI.Tag = ifi.FullName
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Validating runs when focus leaves the box, and the list is rebuilt only if the language text
    ''' actually changed.
    ''' </summary>
    Private Sub tbSprache_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbSprache.Validating
        If mSpracheKurz = tbSprache.Text Then Exit Sub
        mSpracheKurz = tbSprache.Text
        MachListView()
    End Sub
End Class
