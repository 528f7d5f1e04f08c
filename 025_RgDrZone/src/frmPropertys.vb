''' <summary>
''' Three modal dialogs let the user edit the settings of a picture, a line or a text object. Each
''' StarteForm keeps the object in a field, copies its current values into the controls, blocks in
''' ShowDialog and then returns the OK flag. Only the OK handler writes control values back to the
''' object, so cancelling leaves the object untouched. Both buttons end the dialog with Hide, which
''' releases ShowDialog so that StarteForm can return.
''' </summary>
Public Class frmBildPropertys

    ''' <summary>
    ''' OK is cleared before each dialog and set by the two buttons, and StarteForm returns it once ShowDialog has ended.
    ''' </summary>
    Dim OK As Boolean = False
    Dim mBildObject As cPictureBox = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Function StarteForm(ByVal btm As cPictureBox) As Boolean

        ' With no object, the dialog is not shown and the flag is returned as it currently stands.
        If btm Is Nothing Then Return OK
        mBildObject = btm
        OK = False

        cbProportionen.Checked = mBildObject.ProportionBehalten

        Me.ShowDialog()
        Return OK

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The object changes only here, so a cancelled dialog leaves ProportionBehalten as it was.
        mBildObject.ProportionBehalten = cbProportionen.Checked
        OK = True
        Me.Hide()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        OK = False
        Me.Hide()
    End Sub

End Class

Public Class frmLinienPropertys

    Dim OK As Boolean = False
    Dim mLinie As cLinie = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Function StarteForm(ByVal btm As cLinie) As Boolean

        ' With no object, the dialog is not shown and the flag is returned as it currently stands.
        If btm Is Nothing Then Return OK
        mLinie = btm

        ' Kept within the control's 1 to 5, so a line whose LinienBreite is 0 opens too.
        NumericUpDown1.Value = Math.Min(Math.Max(mLinie.LinienBreite, NumericUpDown1.Minimum), NumericUpDown1.Maximum)
        ' The label's BackColor holds the chosen colour until OK, so a colour that was picked and
        ' then cancelled never reaches the line.
        lblColor.BackColor = mLinie.BackColor

        Me.ShowDialog()
        Return OK

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The control already kept the width within its range, so the value stored here is one the
        ' user could pick.
        mLinie.LinienBreite = NumericUpDown1.Value
        mLinie.BackColor = lblColor.BackColor
        OK = True
        Me.Hide()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        OK = False
        Me.Hide()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With ColorDialog1
            .FullOpen = True
            ' The picker opens on the colour shown now, and if the picker itself is cancelled the
            ' label keeps that colour.
            .Color = lblColor.BackColor
            If .ShowDialog() = DialogResult.OK Then lblColor.BackColor = .Color
        End With
    End Sub
End Class

Public Class frmTextPropertys

    Dim OK As Boolean = False
    Dim mTextObject As cTextBox = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Function StarteForm(ByVal btm As cTextBox) As Boolean

        If btm Is Nothing Then Return OK
        mTextObject = btm

        ' All three are cleared first so that no choice from an earlier opening stays checked.
        rbLeft.Checked = False
        rbCenter.Checked = False
        rbRight.Checked = False
        If mTextObject.TextAlign = HorizontalAlignment.Left Then
            rbLeft.Checked = True
        ElseIf mTextObject.TextAlign = HorizontalAlignment.Center Then
            rbCenter.Checked = True
        ElseIf mTextObject.TextAlign = HorizontalAlignment.Right Then
            rbRight.Checked = True
        End If

        cbNoPrn.Checked = mTextObject.NichtDrucken

        cbStretch.Checked = mTextObject.Stretch

        Me.ShowDialog()
        Return OK

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' If no button is checked, TextAlign keeps its old value.
        If rbLeft.Checked = True Then
            mTextObject.TextAlign = HorizontalAlignment.Left
        ElseIf rbCenter.Checked = True Then
            mTextObject.TextAlign = HorizontalAlignment.Center
        ElseIf rbRight.Checked = True Then
            mTextObject.TextAlign = HorizontalAlignment.Right
        End If

        ' Both flags are copied back only on OK, like the alignment.
        mTextObject.NichtDrucken = cbNoPrn.Checked
        mTextObject.Stretch = cbStretch.Checked

        OK = True
        Me.Hide()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        OK = False
        Me.Hide()
    End Sub
End Class
