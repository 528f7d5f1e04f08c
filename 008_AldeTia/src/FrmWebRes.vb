''' <summary>
''' A form that gathers per-day, per-category room availability and prices for a configured number
''' of months from the working date, and sends them. StartWebres either opens the form as a dialog
''' or, in silent mode, runs the transfer and saves at once. Aufgehts builds a clsWebRessourcen
''' object from the configuration and runs it; its Action and ActionNew events drive the progress
''' bar. In the dialog the user can select rows, edit them in the editor group, apply the edits with
''' Button3 and send with Button4. Closing the form ends the whole application.
''' </summary>
Public Class FrmWebRes


    Private mSilent As Boolean = False
    Friend WithEvents cWR As clsWebRessourcen
    Dim Texte(10) As String

    Public Sub StartWebres(ByVal Silent As Boolean)

        ' Or evaluates both conditions; if either the month count or the ID is below 1, nothing
        ' happens and no form is shown.
        If Cnf.WebresMonate < 1 Or Cnf.WebresID < 1 Then
            Exit Sub
        Else
                mSilent = Silent


                ' Texte is filled only in interactive mode, so in silent mode MeldeTexte receives
                ' an array of Nothing entries.
                If Not mSilent Then

                Texte(0) = Mu.TransText("Vorbereitungen")
                Texte(1) = Mu.TransText("Datei für Übertagung erstellen")
                Texte(2) = Mu.TransText("Daten speichern und senden")
                Texte(3) = Mu.TransText("Übertragung erfolgreich abgeschlossen")
                Texte(4) = Mu.TransText("Keine Kategorien für Webres gefunden")
                Texte(5) = Mu.TransText("Daten ermitteln für Kategorie:")
                Texte(6) = Mu.TransText("Daten auf Veränderungen prüfen")


                With Me.ListView1
                    Dim CW As Integer
                    .MultiSelect = True
                    .HideSelection = False
                    .FullRowSelect = True
                    .View = View.Details
                    .LabelEdit = False
                    .Columns.Clear()

                    ' Column widths are weights of one hundredth of the list width, adding up to
                    ' 98. For example, a width of 800 gives CW 8, so Datum is 72 pixels wide. CInt
                    ' rounds, so a width of 850 (8.5) gives CW 8.
                    CW = CInt(.Width / 100)

                    .Columns.Add("Datum", CW * 9, HorizontalAlignment.Left)
                    .Columns.Add("Kategorie", CW * 11, HorizontalAlignment.Left)
                    .Columns.Add("Webres", CW * 7, HorizontalAlignment.Left)
                    .Columns.Add("Betten", CW * 7, HorizontalAlignment.Left)
                    .Columns.Add("Frei", CW * 5, HorizontalAlignment.Left)


                    .Columns.Add("Preis 1 pers.", CW * 9, HorizontalAlignment.Right)
                    .Columns.Add("Preis 2 pers.", CW * 9, HorizontalAlignment.Right)
                    .Columns.Add("Preis 3 pers.", CW * 9, HorizontalAlignment.Right)
                    .Columns.Add("Preis 4 pers", CW * 9, HorizontalAlignment.Right)
                    .Columns.Add("Preis Frühst.", CW * 9, HorizontalAlignment.Right)

                    .Columns.Add("Inkl. Frühst.", CW * 7, HorizontalAlignment.Left)
                    .Columns.Add("Neu", CW * 7, HorizontalAlignment.Left)


                End With

                    Me.lblMonate.Text = Cnf.WebresMonate.ToString
                    Me.lblValuta.Text = Cnf.WebresValuta

                Mu.TrasWindow(Me)
                ' ShowDialog blocks until the form closes; in this mode the transfer only starts
                ' from Button2.
                Me.ShowDialog()
                Else


                    ' In silent mode the form is never shown: Aufgehts runs and then saves, and
                    ' the form is closed straight away.
                    Aufgehts()
                Me.Close()
                End If

            End If

     

    End Sub

    Private Sub FrmWebRes_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Application.Exit ends the message loop, so closing this form, whether by Button1 or
        ' otherwise, ends the program.
        Application.Exit()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Aufgehts()
    End Sub

    Private Sub Aufgehts()
        Dim Start As DateTime
        Dim Ende As DateTime
        Dim Meldung As String

        Start = Cnf.Arbeitsdatum
        ' The range runs from the working date forward by the configured months. For example, a
        ' start of the 15th of January with 3 months ends on the 15th of April.
        Ende = DateAdd(DateInterval.Month, Cnf.WebresMonate, Start)

        Meldung = ""
        Cursor.Current = Cursors.WaitCursor
        pbAktion.Visible = True
        ' Each run replaces cWR. Because the field is WithEvents, the event handlers move to the
        ' new instance.
        cWR = New clsWebRessourcen(Start, Ende)
        cWR.HotelID = CStr(Cnf.WebresID)
        cWR.MitPreise = Cnf.WebresMitPreise
        cWR.MeldeTexte(Texte)
        ' GO returns the status text that is later shown in lblAktion.
        Meldung = cWR.GO

        If Not mSilent Then

            ZeigListe()
            pbAktion.Visible = False
            lblAktion.Text = Meldung
            Cursor.Current = Cursors.Default


        Else
            ' Only the silent path saves here; interactive runs wait for Button4 so that edited
            ' rows can be sent.
            cWR.SaveWebres()

        End If

    End Sub

    Private Sub ZeigListe()
        Dim I As ListViewItem
        ' The list is rebuilt in full from cWR.Trans. Each item's Tag holds its day object, so
        ' later edits change that object directly. Sub-items must be added in the same order as
        ' the columns.
        Dim Liste As clsWebTransDays = cWR.Trans
        Dim ONeu As clsWebTransDay

        With Me.ListView1
            .BeginUpdate()
            .Sorting = SortOrder.None
            .Items.Clear()


            For Each ONeu In Liste

                I = .Items.Add(ONeu.Datum.ToShortDateString)
                I.Tag = ONeu
                With I.SubItems
                    .Add(ONeu.Kategorie)
                    .Add(ONeu.WebResKat)
                    .Add(ONeu.Belegung.ToString)
                    .Add(ONeu.FreigegebeneZimmer.ToString)

                    .Add(FormatCurrency(ONeu.Preis1))
                    .Add(FormatCurrency(ONeu.Preis2))
                    .Add(FormatCurrency(ONeu.Preis3))
                    .Add(FormatCurrency(ONeu.Preis4))

                    .Add(FormatCurrency(ONeu.PreisFruest))


                    If ONeu.InklFruest Then
                        .Add("X")
                    Else
                        .Add("")
                    End If

                    If ONeu.Changed Then
                        .Add("X")
                    Else
                        .Add("")
                    End If

                End With

            Next

            .EndUpdate()

        End With


    End Sub

    Private Sub cWR_Action(ByVal Value As Integer) Handles cWR.Action

        If Not mSilent Then
            ' The value must lie between 0 and the Maximum set by the last ActionNew, otherwise
            ' ProgressBar throws.
            pbAktion.Value = Value
            pbAktion.Refresh()

        End If


    End Sub

    Private Sub cWR_ActionNew(ByVal Text As String, ByVal MaxValue As Integer) Handles cWR.ActionNew

        If Not mSilent Then

            Me.lblAktion.Text = Text
            Me.lblAktion.Refresh()

            Me.pbAktion.Maximum = MaxValue
            Me.pbAktion.Value = 0
            Me.pbAktion.Refresh()

        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' This Static flag keeps its value between clicks, so a second click while SaveWebres runs
        ' is ignored.
        Static Sendet As Boolean

        If cWR Is Nothing Then
            Mel.Message("Keine Daten zum Senden vorhanden")
            Exit Sub
        End If

        If Sendet Then Exit Sub
        Sendet = True
        Me.lblAktion.Text = cWR.SaveWebres
        Sendet = False

    End Sub

    ''' <summary>
    ''' The editor is reset and disabled after changes are applied, until a row is selected again.
    ''' </summary>
    Private Sub EditorLeer()

        Me.GroupBox1.Enabled = False
        Me.unFrueSt.Value = 0
        Me.unFrei.Value = 0
        Me.cbInklFruest.Checked = True

        Me.unPers1.Value = 0
        Me.unPers2.Value = 0
        Me.unPers3.Value = 0
        Me.unPers4.Value = 0

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim O As clsWebTransDay

        If ListView1.SelectedItems.Count > 0 Then

            ' Only the first selected row fills the editor, but Button3 writes the editor values
            ' to every selected row.
            O = CType(ListView1.SelectedItems(0).Tag, clsWebTransDay)

            ' Each value must lie within the control's Minimum and Maximum, or NumericUpDown
            ' throws.
            Me.unFrueSt.Value = O.PreisFruest


            Me.unFrei.Value = O.FreigegebeneZimmer
            Me.cbInklFruest.Checked = O.InklFruest


            With O
                Me.unPers1.Value = .Preis1
                Me.unPers2.Value = .Preis2
                Me.unPers3.Value = .Preis3
                Me.unPers4.Value = .Preis4

            End With

            Me.GroupBox1.Enabled = True

        End If

    End Sub

    Private Sub cbInklFruest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    cbInklFruest.CheckedChanged

        ' If breakfast is included, the separate breakfast price is hidden and set to 0, so
        ' Button3 stores 0 for those days.
        If Not Me.cbInklFruest.Checked Then
            Me.lblFruehst.Visible = True
            Me.unFrueSt.Visible = True
        Else
            Me.lblFruehst.Visible = False
            Me.unFrueSt.Visible = False
            Me.unFrueSt.Value = 0

        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Li As ListViewItem
        Dim Day As clsWebTransDay


        For Each Li In ListView1.SelectedItems

            Day = CType(Li.Tag, clsWebTransDay)
            Day.PreisFruest = CDec(Me.unFrueSt.Value)
            Day.FreigegebeneZimmer = CInt(Me.unFrei.Value)
            Day.InklFruest = Me.cbInklFruest.Checked

            Day.Preis1 = CDec(Me.unPers1.Value)
            Day.Preis2 = CDec(Me.unPers2.Value)
            Day.Preis3 = CDec(Me.unPers3.Value)
            Day.Preis4 = CDec(Me.unPers4.Value)

            ' Changed marks the day for the Neu column; ZeigListe shows it as X.
            Day.Changed = True


        Next

        ' Rebuilding the list clears the selection, which is why the editor is emptied afterwards.
        ZeigListe()
        Me.EditorLeer()


    End Sub
End Class
