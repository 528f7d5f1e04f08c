''' <summary>
''' Lets the user fetch, review, edit and send per-day room category data (occupancy, released
''' rooms, prices, breakfast) for a date range that starts at the working date and spans the
''' configured number of months. StartWebres checks the configuration, then either shows the form or
''' runs the whole job unattended. Aufgehts lets clsWebRessourcen collect the data, and its progress
''' events drive the progress bar. ZeigListe fills the list with the resulting day objects.
''' Selecting rows loads the editor, and Button3 writes the edited values back into every selected
''' day. btnSenden saves, and closing the form ends the application.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Created anew on each Aufgehts run and Nothing before the first one, which btnSenden checks.
    ''' WithEvents routes its Action and ActionNew events to the progress handlers below.
    ''' </summary>
    Friend WithEvents cWR As clsWebRessourcen
    Dim mSilent As Boolean = False
    ''' <summary>
    ''' Status texts handed to cWR through MeldeTexte. Only slots 0 to 6 are filled, and only in
    ''' interactive mode, so silent runs pass an array of Nothing entries.
    ''' </summary>
    Dim Texte(10) As String
    Public Sub StartWebres(ByVal Silent As Boolean)
        ' Returns without doing anything if the months count or ID is below 1 or the password is
        ' empty. In silent mode the form is then never closed either.
        If Cnf.GlobalMonate < 1 Or Cnf.GlobalID < 1 Or Cnf.GlobalPasswort = "" Then Exit Sub
        mSilent = Silent
        If mSilent = False Then
            Texte(0) = Mu.TransText("Vorbereitungen")
            Texte(1) = Mu.TransText("Datei für Übertagung erstellen")
            Texte(2) = Mu.TransText("Daten speichern und senden")
            Texte(3) = Mu.TransText("Übertragung erfolgreich abgeschlossen")
            Texte(4) = Mu.TransText("Keine Kategorien für Global gefunden")
            Texte(5) = Mu.TransText("Daten ermitteln für Kategorie:")
            Texte(6) = Mu.TransText("Daten auf Veränderungen prüfen")
            With ListView1
                .MultiSelect = True
                .HideSelection = False
                .FullRowSelect = True
                .View = View.Details
                .LabelEdit = False
                .Columns.Clear()
                ' breite is one percent of the list width, and the multipliers below add up to 98,
                ' so the columns fill about 98% of it. For example, a width of 800 gives breite 8
                ' and a Datum column of 72 pixels.
                Dim breite As Integer = CInt(.Width / 100)
                .Columns.Add("Datum", breite * 9, HorizontalAlignment.Left)
                .Columns.Add("Kategorie", breite * 11, HorizontalAlignment.Left)
                .Columns.Add("Webres", breite * 7, HorizontalAlignment.Left)
                .Columns.Add("Betten", breite * 7, HorizontalAlignment.Left)
                .Columns.Add("Frei", breite * 5, HorizontalAlignment.Left)
                .Columns.Add("Preis 1 pers.", breite * 9, HorizontalAlignment.Right)
                .Columns.Add("Preis 2 pers.", breite * 9, HorizontalAlignment.Right)
                .Columns.Add("Preis 3 pers.", breite * 9, HorizontalAlignment.Right)
                .Columns.Add("Preis 4 pers", breite * 9, HorizontalAlignment.Right)
                .Columns.Add("Preis Frühst.", breite * 9, HorizontalAlignment.Right)
                .Columns.Add("Inkl. Frühst.", breite * 7, HorizontalAlignment.Left)
                .Columns.Add("Neu", breite * 7, HorizontalAlignment.Left)
            End With
            lblMonate.Text = Cnf.GlobalMonate.ToString
            lblValuta.Text = Cnf.GlobalValuta
            Mu.TrasWindow(Me)
            ' Blocks until the form closes; the work itself starts only when the user clicks
            ' Button2.
            Me.ShowDialog()
        Else
            ' Silent mode runs and saves inside Aufgehts, then Close raises Closed, which exits
            ' the application.
            Aufgehts()
            Me.Close()
        End If
    End Sub

    Private Sub FrmGlobal_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Ends the whole application in both modes, not just this form.
        Application.Exit()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call Aufgehts()
    End Sub

    Private Sub Aufgehts()
        Dim AnDatum As Date = Cnf.Arbeitsdatum
        ' DateAdd clamps to the month end, so 31 January plus one month gives the last day of
        ' February.
        Dim endDum As Date = DateAdd(DateInterval.Month, Cnf.GlobalMonate, AnDatum)
        Dim Rueckantwort As String = ""
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        pbAktion.Visible = True
        cWR = New clsWebRessourcen(AnDatum, endDum)
        cWR.HotelID = CStr(Cnf.GlobalID)
        cWR.MitPreise = Cnf.GlobalMitPreise
        cWR.MeldeTexte(Texte)
        ' GO returns a status text that interactive mode shows in lblAktion.
        Rueckantwort = cWR.GO
        If mSilent = False Then
            ZeigListe()
            pbAktion.Visible = False
            lblAktion.Text = Rueckantwort
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Else
            ' Only silent mode saves here; interactive mode waits for btnSenden so the user can
            ' edit the days first.
            cWR.Save()
        End If
    End Sub

    Private Sub ZeigListe()
        Dim ListItm As ListViewItem
        Dim Liste As clsWebTransDays = cWR.Trans
        With ListView1
            .BeginUpdate()
            ' No sorting, so rows keep the order of cWR.Trans.
            .Sorting = System.Windows.Forms.SortOrder.None
            .Items.Clear()
            For Each Ds As clsWebTransDay In Liste
                With .Items
                    ListItm = .Add(Ds.Datum.ToShortDateString)
                    ' The day object itself is kept in Tag so the selection handler and Button3
                    ' can read and change it directly.
                    ListItm.Tag = Ds
                    With ListItm.SubItems
                        .Add(Ds.Kategorie)
                        .Add(Ds.WebResKat)
                        .Add(Ds.Belegung.ToString)
                        .Add(Ds.FreigegebeneZimmer.ToString)
                        .Add(FormatCurrency(Ds.Preis1))
                        .Add(FormatCurrency(Ds.Preis2))
                        .Add(FormatCurrency(Ds.Preis3))
                        .Add(FormatCurrency(Ds.Preis4))
                        .Add(FormatCurrency(Ds.PreisFruest))
                        If Ds.InklFruest = True Then .Add("X") Else .Add("")
                        If Ds.Changed = True Then .Add("X") Else .Add("")
                    End With
                End With
            Next Ds
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' Progress values must stay between 0 and the MaxValue set by the last ActionNew, or the
    ''' ProgressBar throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub cWR_Action(ByVal Value As Integer) Handles cWR.Action
        If mSilent = False Then
            pbAktion.Value = Value
            pbAktion.Refresh()
        End If
    End Sub

    Private Sub cWR_ActionNew(ByVal Text As String, ByVal MaxValue As Integer) Handles cWR.ActionNew
        If mSilent = False Then
            lblAktion.Text = Text
            lblAktion.Refresh()
            pbAktion.Maximum = MaxValue
            pbAktion.Value = 0
            pbAktion.Refresh()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSenden.Click
        ' Static keeps the flag between clicks, so a click that arrives while an earlier Save is
        ' still running is ignored.
        Static Beschaeftigt As Boolean
        If cWR Is Nothing Then
            Mel.Message("Keine Daten zum Senden vorhanden")
            Exit Sub
        End If
        If Beschaeftigt = True Then Exit Sub
        Beschaeftigt = True
        lblAktion.Text = cWR.Save
        Beschaeftigt = False
    End Sub
    ''' <summary>
    ''' Setting cbInklFruest to checked also hides the breakfast price through its CheckedChanged
    ''' handler.
    ''' </summary>
    Private Sub EditorLeer()
        GroupBox1.Enabled = False
        unFrueSt.Value = 0
        unFrei.Value = 0
        cbInklFruest.Checked = True
        unPers1.Value = 0
        unPers2.Value = 0
        unPers3.Value = 0
        unPers4.Value = 0
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            ' Only the first selected row fills the editor, even though Button3 applies the values
            ' to all selected rows.
            With CType(ListView1.SelectedItems(0).Tag, clsWebTransDay)
                unFrueSt.Value = CDbl(.PreisFruest)
                unFrei.Value = .FreigegebeneZimmer
                cbInklFruest.Checked = .InklFruest
                unPers1.Value = CDbl(.Preis1)
                unPers2.Value = CDbl(.Preis2)
                unPers3.Value = CDbl(.Preis3)
                unPers4.Value = CDbl(.Preis4)
                GroupBox1.Enabled = True
            End With
        End If
    End Sub

    Private Sub cbInklFruest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbInklFruest.CheckedChanged
        ' Included breakfast hides the separate breakfast price and zeroes it, so days saved with
        ' InklFruest get PreisFruest 0.
        If cbInklFruest.Checked = False Then
            lblFruehst.Visible = True
            unFrueSt.Visible = True
        Else
            lblFruehst.Visible = False
            unFrueSt.Visible = False
            unFrueSt.Value = 0
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Every selected day receives the same editor values, overwriting its own, and is flagged
        ' Changed so the Neu column shows X.
        For Each Eintrag As ListViewItem In ListView1.SelectedItems
            With CType(Eintrag.Tag, clsWebTransDay)
                .PreisFruest = CDec(unFrueSt.Value)
                .FreigegebeneZimmer = CInt(unFrei.Value)
                .InklFruest = cbInklFruest.Checked
                .Preis1 = CDec(unPers1.Value)
                .Preis2 = CDec(unPers2.Value)
                .Preis3 = CDec(unPers3.Value)
                .Preis4 = CDec(unPers4.Value)
                .Changed = True
            End With
        Next Eintrag
        ' Rebuilding the list clears the selection, so the editor is reset and disabled to match.
        Call ZeigListe()
        Call EditorLeer()
    End Sub
End Class
