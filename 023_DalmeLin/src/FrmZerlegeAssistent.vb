' Shows the first three lines of a record file in three text boxes and reports the current
' selection in any of them. StarteAssistent first reads the file path from an INI setting, then
' loads the lines, then shows the form on top. Each click, mouse move, mouse up or key up in a box
' calls ZeigMarkierung. It shows the selected text, its 1-based start, its length and the
' character code of its first character, for locating fields by position.
Imports System.IO

Public Class FrmZerlegeAssistent

    Private LenZeile As Integer = 0
    Private mTelDateiName As String
    Private Gespeichert As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The INI read must come before LeseDatensatz, because LeseDatensatz checks for the file named
    ''' in mTelDateiName.
    ''' </summary>
    Public Sub StarteAssistent()
        '
        LeseIniDatei()
        LeseDatensatz()
        Me.TopMost = True
        '
        ModStart.Mu.TrasWindow(Me)
        Me.Show()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub LeseIniDatei()
        Dim DName As String = mIniDateiNameTelefon
        Dim Section As String = "FILE"
        ' The path comes from the "FileName" key in the "FILE" section.
        mTelDateiName = INIGetValue(DName, Section, "FileName")
    End Sub

    ''' <summary>
    ''' Trimmed-empty or non-numeric text gives 0; otherwise CInt converts it, so "12" gives 12 and
    ''' "abc" gives 0.
    ''' </summary>
    Private Function GetInt(ByVal Text As String) As Integer
        Dim ret As Integer = 0
        If Text.Trim.Length > 0 Then
            If IsNumeric(Text) Then
                ret = CInt(Text)
            Else
                ret = 0
            End If
        Else
            ret = 0
        End If
        Return ret
    End Function

    Private Sub LeseDatensatz()
        Dim ZerlegeDatei As String = ""
        ' The configured file is preferred; if it is absent, the same name with "temp" appended is
        ' tried, e.g. "tel.txt" falls back to "tel.txttemp".
        If System.IO.File.Exists(mTelDateiName) Then
            ZerlegeDatei = mTelDateiName
        End If
        '
        If ZerlegeDatei = "" Then
            If System.IO.File.Exists(mTelDateiName & "temp") Then
                ZerlegeDatei = mTelDateiName & "temp"
            End If
        End If

        '
        If System.IO.File.Exists(ZerlegeDatei) Then
            ' Read as ASCII, so any byte above 127 appears as '?' in the boxes.
            Dim sr As StreamReader = New StreamReader(ZerlegeDatei, System.Text.Encoding.ASCII)
            Dim inpZ As String = ""           'Entspricht einem vollen Datensatz
            Dim wantZ As Integer = 1          'Diese Zeile wollen wir haben
            ' Line n goes into box tbn; reading stops after the third line or at end of file, so a
            ' shorter file leaves the remaining boxes unchanged.
            While True

                inpZ = sr.ReadLine
                If inpZ Is Nothing Then Exit While
                Select Case wantZ
                    Case 1
                        tb1.Text = inpZ
                    Case 2
                        tb2.Text = inpZ
                    Case 3
                        tb3.Text = inpZ
                End Select
                '
                wantZ += 1
                If wantZ <= 3 Then
                Else
                    Exit While
                End If
                '
            End While
            sr.Close()
            ' Label3 is shown only when neither file exists.
            Me.Label3.Visible = False
        Else
            Me.Label3.Visible = True
        End If
    End Sub


    Private Sub tb1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb1.MouseUp
        ZeigMarkierung(tb1)
    End Sub

    Private Sub tb2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb2.MouseUp
        ZeigMarkierung(tb2)
    End Sub

    Private Sub tb3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb3.MouseUp
        ZeigMarkierung(tb3)
    End Sub
    ''' <summary>
    ''' SelectionStart is 0-based, so it is shown plus one. Selecting "BC" in "ABCD" gives start 2,
    ''' length 2 and code 66 for "B". The code labels are hidden when nothing is selected.
    ''' </summary>
    Private Sub ZeigMarkierung(ByVal tb As TextBox)
        Dim st As String = tb.SelectedText
        Dim tbs As Integer = tb.SelectionStart
        Dim tbl As Integer = tb.SelectionLength
        Dim tbe As Integer = tbs + tbl
        '
        Me.Label1.Text = st
        lblStart.Text = (tbs + 1).ToString
        lblLen.Text = tbl.ToString
        '
        If st.Length > 0 Then
            Me.Label4.Visible = True
            Me.lblAsci.Visible = True
            lblAsci.Text = CStr(Asc(st.Substring(0, 1)))
        Else
            Me.Label4.Visible = False
            Me.lblAsci.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Click, MouseMove and KeyUp handlers keep the display current while a selection is dragged or
    ''' extended with the keyboard.
    ''' </summary>
    Private Sub tb1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb1.Click
        ZeigMarkierung(tb1)
    End Sub

    Private Sub tb1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb1.MouseMove
        ZeigMarkierung(tb1)
    End Sub

    Private Sub tb1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tb1.KeyUp
        ZeigMarkierung(tb1)
    End Sub

    Private Sub tb2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb2.Click
        ZeigMarkierung(tb2)
    End Sub

    Private Sub tb2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb2.MouseMove
        ZeigMarkierung(tb2)
    End Sub

    Private Sub tb2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tb2.KeyUp
        ZeigMarkierung(tb2)
    End Sub

    Private Sub tb3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb3.Click
        ZeigMarkierung(tb3)
    End Sub

    Private Sub tb3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb3.MouseMove
        ZeigMarkierung(tb3)
    End Sub

    Private Sub tb3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tb3.KeyUp
        ZeigMarkierung(tb3)
    End Sub
End Class
