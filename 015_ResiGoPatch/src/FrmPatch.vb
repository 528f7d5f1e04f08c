' Patches an installed application folder with the files shipped in the patch's own Data folder.
' On load the form closes if another copy is running, rounds its window, loads its captions and
' messages from a language text file, and then looks for ResiGo.exe in two fixed Program Files
' locations; if both miss, it lets the user pick the file. btnStart_Click runs a chain of steps,
' and each one runs only while ResiGoEXEPfadOK is still True: the country check, the database lock
' checks, a write test, the version check, a backup into the RGBA subfolder, and finally the copy
' from Data. If the copy fails, the backup is copied back. BackUpOk and CopyOk are set True by the
' caller before CopyFolder runs and are cleared by CopyFolder's error handler, and every message
' comes from Texte, so SetzeTexte must run first.
Imports System.IO

Public Class FrmPatch

    ''' <summary>
    ''' Upper-case language part of the culture name, for example "DE", set by SetzeTexte;
    ''' btnStart_Click declares a local of the same name that hides it.
    ''' </summary>
    Private mSprachKurzzeichen As String = ""
    ''' <summary>
    ''' Folder the patch runs from; it holds the Config*.TXT files and the Data folder to be copied.
    ''' </summary>
    Private PubPfad As String = ""
    ''' <summary>
    ''' Folder of the installed ResiGo.exe, without a trailing separator; btnSuche_Click cuts the
    ''' file name off before storing the final value.
    ''' </summary>
    Private ResiGoEXEPfad As String = ""
    ''' <summary>
    ''' Set in btnStart_Click to the RGBA subfolder inside the installation folder.
    ''' </summary>
    Private BackUpPfad As String = ""
    ''' <summary>
    ''' Gate for the whole patch run: every step in btnStart_Click checks it, and any failing check
    ''' sets it to False, so the steps after it are skipped.
    ''' </summary>
    Private ResiGoEXEPfadOK As Boolean = False
    Private ResiGoIsSQL As Boolean = False
    ''' <summary>
    ''' BackUpOk and CopyOk are only ever cleared by CopyFolder's Catch or by MakeBackUP, so the
    ''' caller must set them True before each copy and read them afterwards.
    ''' </summary>
    Private BackUpOk As Boolean = False
    Private CopyOk As Boolean = False
    Private ResiGoSystemIsSQL As Boolean = False

    ''' <summary>
    ''' Holds 23 entries (indexes 0 to 22), one per line of the config file: 0 to 5 are captions, 6
    ''' to 9 are error messages (7 has a [1] placeholder), 10 to 16 and 20 are progress texts, 17 is
    ''' the closing caption, 18 and 19 are copy prefixes, and 21 and 22 are version errors.
    ''' </summary>
    Private Texte(22) As String
    ''' <summary>
    ''' Used to split off the last path segment: the separator of the paths the system hands back
    ''' ("\" on Windows, "/" under Mono).
    ''' </summary>
    Private ReadOnly cBS As Char = Path.DirectorySeparatorChar

    ''' <summary>
    ''' TestEXEVersion fills the Old values from the installed ResiGo.exe and the New values from
    ''' the copy in Data, taking the file major part and the file build part.
    ''' </summary>
    Private MajorVersionOld As Integer = 0
    Private DBVersionOld As Integer = 0
    Private MajorVersionNew As Integer = 0
    Private DBVersionNew As Integer = 0

    Private Sub FrmPatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When another process with the same name exists, the form closes before any path is read
        ' or searched.
        If AppPrevInstance() Then
            Me.Close()
        Else
            PubPfad = Application.StartupPath

            Dim w As Integer = Me.Width
            Dim h As Integer = Me.Height
            ' Clips the window to a rounded rectangle the size of the form.
            abrunden(Me, 0, 0, w, h, 25)

            SetzeTexte()
            ' lblError is given the same bounds as gbSuche, so an error appears in exactly the
            ' spot the search group uses.
            lblError.Location = gbSuche.Location
            lblError.Size = gbSuche.Size
            ' Load runs before the form is first shown, so the form is shown here to stay visible
            ' while the search runs.
            Me.Show()
            SucheResiGo()
        End If
    End Sub

    Private Function AppPrevInstance() As Boolean
        Dim ret As Boolean
        ' The current process counts itself, so a count above 1 means another process with this
        ' name is running.
        If System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            ret = True
        Else
            ret = False
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Builds the outline from four arcs, starting at the top right and going clockwise, and
    ''' CloseFigure joins them with straight edges. Radius is the size of each arc's bounding
    ''' square, so the visible corner radius is half of it: with 25, each corner arc sits in a 25 by
    ''' 25 box, for example at x = width - 25 on the right side.
    ''' </summary>
    Public Sub abrunden(ByVal was As Form, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer)
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath()

        gp.AddArc(x + width - radius, y, radius, radius, 270, 90)
        gp.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90)
        gp.AddArc(x, y + height - radius, radius, radius, 90, 90)
        gp.AddArc(x, y, radius, radius, 180, 90)
        gp.CloseFigure()

        was.Region = New Region(gp)

        gp.Dispose()
    End Sub

    Private Sub SetzeTexte()
        Dim applCKUI As String = System.Windows.Forms.Application.CurrentCulture.Name

        ' For "de-AT", InStr (1-based) returns 3, and Substring(0, 2) gives "de", which becomes
        ' "DE". A culture name without a hyphen makes InStr return 0, and the length -1 throws.
        mSprachKurzzeichen = applCKUI.Substring(0, InStr(applCKUI, "-") - 1).ToUpper

        ' Looks for Config plus the language code, for example ConfigDE.TXT, and falls back to
        ' ConfigEN.TXT when that file does not exist.
        Dim ConfigTXTName As String = Me.PubPfad + "\Config" & mSprachKurzzeichen & ".TXT"
        If Not File.Exists(ConfigTXTName) Then
            ConfigTXTName = Me.PubPfad & "\ConfigEN.TXT"
        End If

        Dim sr As StreamReader = File.OpenText(ConfigTXTName)

        ' Reads exactly 23 lines; if the file is shorter, ReadLine returns Nothing for the
        ' remaining entries.
        For i As Integer = 0 To 22
            Texte(i) = sr.ReadLine()
        Next

        sr.Close()

        lblSuche.Text = Texte(0)
        gbSuche.Text = Texte(1)
        lblText1.Text = Texte(2)
        btnStart.Text = Texte(3)
        btnAbbrechen.Text = Texte(4)
        btnSuche.Text = Texte(5)
        btnSucheAbbrechen.Text = Texte(4)
    End Sub

    Private Sub SucheResiGo()

        lblAktion.Text = "ResiGo wird gesucht"

        ' The first attempt uses the Program Files path as is; the second attempt appends " (x86)"
        ' to the same path, so "C:\Program Files" becomes "C:\Program Files (x86)".
        Dim _ResiGoFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        _ResiGoFolder &= "\ZenlaZo\Resigo9"

        If Directory.Exists(_ResiGoFolder) Then
            If File.Exists(_ResiGoFolder & "\" & "ResiGo.exe") Then
                Me.ResiGoEXEPfad = _ResiGoFolder
                Me.ResiGoEXEPfadOK = True
            End If
        End If

        If Not Me.ResiGoEXEPfadOK Then
            _ResiGoFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            _ResiGoFolder &= " (x86)\ZenlaZo\Resigo9"
            If Directory.Exists(_ResiGoFolder) Then
                If File.Exists(_ResiGoFolder & "\" & "ResiGo.exe") Then
                    Me.ResiGoEXEPfad = _ResiGoFolder
                    Me.ResiGoEXEPfadOK = True
                End If
            End If
        End If

        ' If neither location holds ResiGo.exe, the search group is shown so the user can browse
        ' for the file; otherwise the patch can start right away.
        If Not Me.ResiGoEXEPfadOK Then
            gbSuche.Visible = True
        Else
            btnStart.Enabled = True

            lblAktion.Text = "Aktualisierung kann gestartet werden."
        End If

    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        Me.Close()
    End Sub

    Private Sub btnSuche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuche.Click
        OpenFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        OpenFileDialog1.Filter = "ResiGo (*.exe)|*.exe|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Title = "Search ResiGo.exe"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Me.ResiGoEXEPfad = OpenFileDialog1.FileName
        End If

        ' If the dialog is cancelled, ResiGoEXEPfad keeps whatever it held before and is checked
        ' again.
        If Me.ResiGoEXEPfad.Length > 0 Then
            ' The match ignores case. For "C:\Apps\R9\ResiGo.exe" the separator plus RESIGO.EXE
            ' starts at index 10, so Substring(0, 10) keeps "C:\Apps\R9"; a result of 0 or -1
            ' leaves the search open.
            Dim tmpCount As Integer = Me.ResiGoEXEPfad.ToUpper.IndexOf(cBS & "RESIGO.EXE")
            If tmpCount > 0 Then
                If File.Exists(Me.ResiGoEXEPfad) Then
                    Me.ResiGoEXEPfad = Me.ResiGoEXEPfad.Substring(0, tmpCount)
                    gbSuche.Visible = False
                    Me.ResiGoEXEPfadOK = True
                    btnStart.Enabled = True
                End If

            End If
        End If

    End Sub

    Private Sub btnSucheAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSucheAbbrechen.Click
        gbSuche.Visible = False
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        '------------ Regionhandling für Sprache und Land --------------
        Dim applCKUI As String = System.Windows.Forms.Application.CurrentCulture.Name
        applCKUI = System.Windows.Forms.Application.CurrentCulture.Name

        ' For "de-AT", InStr returns the 1-based position 3, which used as a 0-based start points
        ' at "A", so two characters give "AT"; the language part becomes "de".
        Dim mLaenderKurzzeichen As String = applCKUI.Substring(InStr(applCKUI, "-"), 2)
        Dim mSprachKurzzeichen As String = applCKUI.Substring(0, InStr(applCKUI, "-") - 1)


        If mLaenderKurzzeichen.ToUpper <> "AT" Then
            MessageBox.Show("Der Patch kann nur in Österreich installiert werden.")
        Else

            ' The backup lies inside the installation folder; CopyFolder skips folders whose name
            ' contains RGBA, so the backup is not copied into itself or overwritten by the patch.
            Me.BackUpPfad = ResiGoEXEPfad & "\" & "RGBA"

            If Me.ResiGoEXEPfadOK Then
                Me.lblAktion.Text = Texte(16)
                Me.lblAktion.Refresh()
                ' A Resigo.UDL file marks a SQL setup, so the Access lock-file check after this
                ' runs only when that file is missing.
                If File.Exists(ResiGoEXEPfad & "\" & "Resigo.UDL") Then
                    Me.ResiGoIsSQL = True
                End If

                If Not Me.ResiGoIsSQL Then
                    If Not Me.ResiGoIsSQL Then
                        ' A .ldb lock file next to the Access database means the database is open,
                        ' and the patch stops with Texte(7), its [1] replaced by the database
                        ' name.
                        If File.Exists(Me.ResiGoEXEPfad & "\" & "Resigo.ldb") Then
                            Dim tmpText As String = Texte(7).Replace("[1]", "ResiGo.mdb")
                            lblError.Text = tmpText
                            lblError.Visible = True
                            Me.ResiGoEXEPfadOK = False
                        End If
                    End If
                End If
            End If

            If Me.ResiGoEXEPfadOK Then
                Me.lblAktion.Text = Texte(15)
                Me.lblAktion.Refresh()
                If File.Exists(ResiGoEXEPfad & "\" & "ResigoSystem.UDL") Then
                    Me.ResiGoSystemIsSQL = True
                End If

                If Not Me.ResiGoSystemIsSQL Then
                    If Not Me.ResiGoIsSQL Then
                        If File.Exists(Me.ResiGoEXEPfad & "\" & "ResigoSystem.ldb") Then
                            Dim tmpText As String = Texte(7).Replace("[1]", "ResiGoSystem.mdb")
                            lblError.Text = tmpText
                            lblError.Visible = True
                            Me.ResiGoEXEPfadOK = False
                        End If
                    End If
                End If
            End If

            If Me.ResiGoEXEPfadOK Then
                Me.lblAktion.Text = Texte(14)
                Me.lblAktion.Refresh()
                Try
                    ' Writes and then deletes a small file to test that the installation folder
                    ' can be written to; Texte(6) is shown if this throws.
                    Dim t1FileName As String = ResiGoEXEPfad & "\" & "Test.sta"

                    If File.Exists(t1FileName) Then
                        File.Delete(t1FileName)
                    End If

                    Dim t1FileHandle As New StreamWriter(t1FileName)
                    t1FileHandle.Write(" ")
                    t1FileHandle.Close()

                    If File.Exists(t1FileName) Then
                        File.Delete(t1FileName)
                    End If

                Catch
                    lblError.Text = Texte(6)
                    lblError.Visible = True

                End Try

            End If


            If Me.ResiGoEXEPfadOK Then
                TestEXEVersion()
                ' Example: installed 10 and patch 9 stops with Texte(21); installed 8 stops with
                ' Texte(22); installed 9 and patch 9 passes. Only the major parts are compared.
                If Me.MajorVersionOld > Me.MajorVersionNew Then
                    lblError.Text = Texte(21)
                    lblError.Visible = True
                    Me.ResiGoEXEPfadOK = False
                    btnStart.Enabled = False
                Else
                    If Me.MajorVersionOld < 9 Then
                        lblError.Text = Texte(22)
                        lblError.Visible = True
                        Me.ResiGoEXEPfadOK = False
                        btnStart.Enabled = False
                    End If

                End If
            End If

            If Me.ResiGoEXEPfadOK Then
                Me.lblAktion.Text = Texte(13)
                Me.lblAktion.Refresh()
                ' Set True before the backup because MakeBackUP and CopyFolder only ever set it to
                ' False.
                Me.BackUpOk = True
                MakeBackUP()
                If Not Me.BackUpOk Then
                    Me.ResiGoEXEPfadOK = False
                    lblError.Text = Texte(8)
                    lblError.Visible = True
                End If
            End If

            If Me.ResiGoEXEPfadOK Then
                Me.lblAktion.Text = Texte(12)
                Me.lblAktion.Refresh()

                ' Resets attributes such as read-only on the top-level files, so the overwrite
                ' copy can delete them; files in subfolders keep their attributes.
                Dim tmpFiles() As String = Directory.GetFiles(ResiGoEXEPfad)
                For i As Integer = 0 To tmpFiles.Length - 1
                    File.SetAttributes(tmpFiles(i), FileAttributes.Normal)
                Next


                Me.CopyOk = True
                ' Overwrite mode deletes each target file before copying and renames the
                ' X-prefixed executables; see CopyFolder.
                CopyFolder(Me.PubPfad & "\" & "Data", ResiGoEXEPfad, Texte(19), True)
                btnStart.Visible = False

                If Me.CopyOk Then

                    btnAbbrechen.Text = Texte(17)

                    Me.lblAktion.Text = Texte(11)
                    Me.lblAktion.Refresh()
                    ' Texte(10) is drawn and then cleared at once, leaving the progress label
                    ' empty after a successful run.
                    Me.lblAktionAnzeige.Text = Texte(10)
                    Me.lblAktionAnzeige.Refresh()
                    Me.lblAktionAnzeige.Text = ""
                    Me.lblAktionAnzeige.Refresh()
                Else
                    lblError.Text = Texte(9)
                    lblError.Visible = True
                    Me.lblAktion.Text = Texte(20)
                    Me.lblAktion.Refresh()


                    ' On a failed copy, the backup is copied back over the installation in
                    ' overwrite mode.
                    CopyFolder(Me.BackUpPfad, Me.ResiGoEXEPfad, Texte(18), True)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the version resources of the installed executable and of the one in Data; the file
    ''' major part drives the check in btnStart_Click.
    ''' </summary>
    Private Sub TestEXEVersion()

        Dim tmpVersion As FileVersionInfo
        ' File names are spelt as the programs are built (ResiGo.exe, Data\, PayPal.exe), since they
        ' are case-sensitive under Mono.
        tmpVersion = FileVersionInfo.GetVersionInfo(Me.ResiGoEXEPfad & "\" & "ResiGo.exe")
        Me.MajorVersionOld = tmpVersion.FileMajorPart
        Me.DBVersionOld = tmpVersion.FileBuildPart

        tmpVersion = FileVersionInfo.GetVersionInfo(Me.PubPfad & "\" & "Data\" & "ResiGo.exe")
        Me.MajorVersionNew = tmpVersion.FileMajorPart
        Me.DBVersionNew = tmpVersion.FileBuildPart

    End Sub

    ''' <summary>
    ''' Errors from KillBackUp end up in this Catch; CopyFolder handles its own errors and clears
    ''' BackUpOk there.
    ''' </summary>
    Private Sub MakeBackUP()
        Try
            KillBackUp()
            CopyFolder(Me.ResiGoEXEPfad, Me.BackUpPfad, Texte(18))
        Catch
            Me.BackUpOk = False
        End Try
    End Sub

    Private Sub KillBackUp()
        If Directory.Exists(Me.BackUpPfad) Then
            lblAktionAnzeige.Text = Texte(10)
            lblAktionAnzeige.Refresh()

            ' Read-only files would stop the recursive delete, so the top-level files are reset to
            ' Normal first.
            Dim tmpFiles() As String = Directory.GetFiles(Me.BackUpPfad)
            For i As Integer = 0 To tmpFiles.Length - 1
                File.SetAttributes(tmpFiles(i), FileAttributes.Normal)
            Next

            Directory.Delete(Me.BackUpPfad, True)
        End If
    End Sub

    ''' <summary>
    ''' Copies a folder tree recursively, one call per folder. An exception is caught in the call
    ''' where it happens, which clears both flags and ends only that call, so the parent call goes
    ''' on with its next subfolder. Without OverWrite, File.Copy throws when the target file already
    ''' exists.
    ''' </summary>
    Private Sub CopyFolder(ByVal Path As String, ByVal NewPath As String, ByVal Text As String, Optional ByVal OverWrite As Boolean = False)

        Try

            Dim tmpFiles() As String = Directory.GetFiles(Path)
            Dim tmpDirs() As String = Directory.GetDirectories(Path)
            Dim i As Integer
            If Not Directory.Exists(NewPath) Then
                Directory.CreateDirectory(NewPath)
            End If

            For i = 0 To tmpFiles.Length - 1
                ' The match ignores case and checks the full path, which keeps the patch program
                ' itself out of both the backup and the patch.
                If tmpFiles(i).ToUpper.IndexOf("RESIGOPATCH.EXE") = -1 Then

                    If OverWrite Then
                        ' The target name is the last segment after splitting on cBS, so the file
                        ' lands directly in NewPath under its own name.
                        If File.Exists(NewPath & "\" & tmpFiles(i).ToString.Split(cBS)(tmpFiles(i).ToString.Split(cBS).Length - 1)) Then
                            File.Delete(NewPath & "\" & tmpFiles(i).ToString.Split(cBS)(tmpFiles(i).ToString.Split(cBS).Length - 1))
                        End If
                    End If
                    lblAktionAnzeige.Text = Text & " " & tmpFiles(i)
                    lblAktionAnzeige.Refresh()

                    File.Copy(tmpFiles(i).ToString, NewPath & "\" & tmpFiles(i).ToString.Split(cBS)(tmpFiles(i).ToString.Split(cBS).Length - 1))
                    If OverWrite Then
                        ' Files whose names start with X are copied under that name. Only when the
                        ' target already holds the file under its plain name is the old file
                        ' deleted and the X copy renamed to the plain name; otherwise the X-named
                        ' file stays. This runs only in overwrite mode, so the backup keeps the
                        ' names as they are.
                        If tmpFiles(i).ToUpper.IndexOf("XDALMELIN.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "DalmeLin.exe") Then
                                File.Delete(NewPath & "\" & "DalmeLin.exe")
                                File.Move(NewPath & "\" & "XDALMELIN.EXE", NewPath & "\" & "DalmeLin.exe")
                            End If
                        End If
                        If tmpFiles(i).ToUpper.IndexOf("XTORRIVEL.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "TorriVel.exe") Then
                                File.Delete(NewPath & "\" & "TorriVel.exe")
                                File.Move(NewPath & "\" & "XTORRIVEL.EXE", NewPath & "\" & "TorriVel.exe")
                            End If
                        End If
                        If tmpFiles(i).ToUpper.IndexOf("XVALSAREX.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "ValsaRex.exe") Then
                                File.Delete(NewPath & "\" & "ValsaRex.exe")
                                File.Move(NewPath & "\" & "XVALSAREX.EXE", NewPath & "\" & "ValsaRex.exe")
                            End If
                        End If
                        If tmpFiles(i).ToUpper.IndexOf("XALDETIA.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "AldeTia.exe") Then
                                File.Delete(NewPath & "\" & "AldeTia.exe")
                                File.Move(NewPath & "\" & "XALDETIA.EXE", NewPath & "\" & "AldeTia.exe")
                            End If
                        End If
                        If tmpFiles(i).ToUpper.IndexOf("XPRIRIBEX.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "PririBex.exe") Then
                                File.Delete(NewPath & "\" & "PririBex.exe")
                                File.Move(NewPath & "\" & "XPRIRIBEX.EXE", NewPath & "\" & "PririBex.exe")
                            End If
                        End If

                        If tmpFiles(i).ToUpper.IndexOf("XPAYPAL.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "PayPal.exe") Then
                                File.Delete(NewPath & "\" & "PayPal.exe")
                                File.Move(NewPath & "\" & "XPAYPAL.EXE", NewPath & "\" & "PayPal.exe")
                            End If
                        End If

                        If tmpFiles(i).ToUpper.IndexOf("XSELVITOR.EXE") > -1 Then
                            If File.Exists(NewPath & "\" & "SelviTor.exe") Then
                                File.Delete(NewPath & "\" & "SelviTor.exe")
                                File.Move(NewPath & "\" & "XSELVITOR.EXE", NewPath & "\" & "SelviTor.exe")
                            End If
                        End If
                    End If
                End If
            Next

            For i = 0 To tmpDirs.Length - 1
                ' Skips a subfolder that is the target itself, which keeps a target inside the
                ' source from being copied into itself.
                If tmpDirs(i) <> NewPath Then
                    Dim tmpTest As Boolean = True
                    ' The match runs on the subfolder's own name, so no folder named with BACKUP
                    ' or RGBA is descended into. This keeps the RGBA backup out of the backup and
                    ' the patch, while the restore still descends into the backup's subfolders.
                    If IO.Path.GetFileName(tmpDirs(i)).ToUpper.IndexOf("BACKUP") > -1 Then
                        tmpTest = False
                    End If
                    If IO.Path.GetFileName(tmpDirs(i)).ToUpper.IndexOf("RGBA") > -1 Then
                        tmpTest = False
                    End If
                    If tmpTest Then
                        ' The recursion passes on the same progress text and OverWrite flag, so
                        ' the whole tree is copied the same way.
                        CopyFolder(tmpDirs(i), NewPath & "\" & tmpDirs(i).ToString.Split(cBS)(tmpDirs(i).ToString.Split(cBS).Length - 1), Text, OverWrite)
                    End If
                End If
            Next

        Catch ex As Exception
            ' The exception text replaces the progress line, so it stays visible after the copy
            ' ends.
            lblAktionAnzeige.Text = ex.Message
            Me.BackUpOk = False
            Me.CopyOk = False
        End Try


    End Sub

End Class
