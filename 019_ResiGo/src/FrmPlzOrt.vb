Imports System.Data.OleDb

''' <summary>
''' Postal code and town look-up, and the nation and state lists of the address masks. The postal
''' codes known are those of the addresses already stored (customers and guests): StartPlzOrt finds
''' the town to a postal code (or the postal code to a town); several hits are offered in a list to
''' choose from. The result is in Plz, Ort, Nation, NationKurz, Bundesland and BundeslandKurz.
''' Nations come from Countrys, states from States (system database).
''' </summary>
Friend Class FrmPlzOrt
    Inherits System.Windows.Forms.Form

    Private mPlz As String = ""
    Private mOrt As String = ""
    Private mNation As String = ""
    Private mNationKurz As String = ""
    Private mBundesland As String = ""
    Private mBundeslandKurz As String = ""
    Private mBundeslaender As New ClsBundeslaender()

    Private ReadOnly lvTreffer As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly btnOK As New Button With {.Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Controls.Add(lvTreffer)
        Controls.Add(btnOK)
        AcceptButton = btnOK
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(460, 260)
        ShowInTaskbar = False
        AddHandler lvTreffer.DoubleClick, Sub() DialogResult = DialogResult.OK
    End Sub

    Friend ReadOnly Property Plz() As String
        Get
            Return mPlz
        End Get
    End Property
    Friend ReadOnly Property Ort() As String
        Get
            Return mOrt
        End Get
    End Property
    Friend ReadOnly Property Nation() As String
        Get
            Return mNation
        End Get
    End Property
    Friend ReadOnly Property NationKurz() As String
        Get
            Return mNationKurz
        End Get
    End Property
    Friend ReadOnly Property Bundesland() As String
        Get
            Return mBundesland
        End Get
    End Property
    Friend ReadOnly Property BundeslandKurz() As String
        Get
            Return mBundeslandKurz
        End Get
    End Property

    ''' <summary>True when an address with this postal code (or, with an empty code, this town) was found and taken.</summary>
    Friend Function StartPlzOrt(ByVal SuchPlz As String, Optional ByVal SuchOrt As String = "") As Boolean
        Dim Feld As String, Wert As String
        If Not Fl.IsLeerStr(SuchPlz) Then
            Feld = "Plz" : Wert = SuchPlz.Trim
        ElseIf Not Fl.IsLeerStr(SuchOrt) Then
            Feld = "Ort" : Wert = SuchOrt.Trim
        Else
            Return False
        End If

        Dim Treffer As New List(Of String())
        For Each Tabelle As String In New String() {"Kunden", "Guests"}
            Dim sql As String = "SELECT DISTINCT Plz, Ort, Nation, NationKurz, Land, LandKurz FROM " & Tabelle &
                                " WHERE " & Feld & "=? AND Ort<>?;"
            Dim rd As OleDbDataReader = Con.ReaderRead(sql, Wert, "")
            While rd.Read
                Dim z As String() = {Fl.GetString(0, rd), Fl.GetString(1, rd), Fl.GetString(2, rd), Fl.GetString(3, rd), Fl.GetString(4, rd), Fl.GetString(5, rd)}
                If Not Treffer.Exists(Function(t) t(0) = z(0) AndAlso t(1) = z(1) AndAlso t(3) = z(3)) Then Treffer.Add(z)
            End While
            Con.ReaderClos(rd)
        Next
        If Treffer.Count = 0 Then Return False

        Dim Wahl As String() = Treffer(0)
        If Treffer.Count > 1 Then
            Text = Mu.TransText("PLZ / Ort")
            btnOK.Text = Mu.TransText("Übernehmen")
            lvTreffer.Items.Clear()
            lvTreffer.Columns.Clear()
            lvTreffer.Columns.Add(Mu.TransText("PLZ"), 70)
            lvTreffer.Columns.Add(Mu.TransText("Ort"), 180)
            lvTreffer.Columns.Add(Mu.TransText("Nation"), 100)
            lvTreffer.Columns.Add(Mu.TransText("Bundesland"), 100)
            For Each t As String() In Treffer
                lvTreffer.Items.Add(New ListViewItem(New String() {t(0), t(1), t(2), t(4)}) With {.Tag = t})
            Next
            lvTreffer.Items(0).Selected = True
            If ShowDialog() <> DialogResult.OK OrElse lvTreffer.SelectedItems.Count = 0 Then Return False
            Wahl = CType(lvTreffer.SelectedItems(0).Tag, String())
        End If
        mPlz = Wahl(0) : mOrt = Wahl(1)
        mNation = Wahl(2) : mNationKurz = Wahl(3)
        mBundesland = Wahl(4) : mBundeslandKurz = Wahl(5)
        Return True
    End Function

    ''' <summary>Fills the nation list and, for the nation shown, the state list.</summary>
    Friend Sub SetComboNation(ByVal cbNation As ComboBox, ByVal cbLand As ComboBox)
        Dim Alt As String = cbNation.Text
        cbNation.BeginUpdate()
        cbNation.Items.Clear()
        For Each n As clsNation In Bbl_Stm.Nationen
            cbNation.Items.Add(n)
        Next
        cbNation.EndUpdate()
        cbNation.Text = Alt
        SetComboBundesland(Alt, cbLand)
    End Sub

    ''' <summary>Takes the nation (by its name) and fills the state list with its states.</summary>
    Friend Sub SetComboBundesland(ByVal NationName As String, ByVal cbLand As ComboBox)
        mNation = NationName
        mNationKurz = ""
        For Each n As clsNation In Bbl_Stm.Nationen
            If n.Name = NationName Then mNationKurz = n.ShortName
        Next
        mBundesland = ""
        mBundeslandKurz = ""
        mBundeslaender = New ClsBundeslaender(mNationKurz)
        cbLand.BeginUpdate()
        cbLand.Items.Clear()
        For Each b As ClsBundesland In mBundeslaender
            cbLand.Items.Add(b)
        Next
        cbLand.EndUpdate()
    End Sub

    ''' <summary>The short form of a state of the nation last set; "" when unknown.</summary>
    Friend Function GetBundeslandKurz(ByVal BundeslandName As String) As String
        mBundesland = BundeslandName
        mBundeslandKurz = ""
        For Each b As ClsBundesland In mBundeslaender
            If b.Name = BundeslandName Then mBundeslandKurz = b.ShortName
        Next
        Return mBundeslandKurz
    End Function
End Class
