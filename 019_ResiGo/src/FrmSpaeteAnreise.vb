''' <summary>
''' Check-in after the booked arrival day: asks whether the stay starts today instead (the
''' departure stays) and returns True with the new dates in NeueAnreise and NeueAbreise.
''' </summary>
Friend Class FrmSpaeteAnreise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only on the True path of StartFragAnreise, always as dates without a time of day; after
    ''' a cancel they keep whatever values they held before.
    ''' </summary>
    Friend Property NeueAnreise As Date
    Friend Property NeueAbreise As Date

    Private ReadOnly lblText As New Label With {.Location = New Point(12, 12), .Size = New Size(360, 40)}
    Private ReadOnly lblAnreise As New Label With {.Location = New Point(12, 62), .AutoSize = True}
    Private ReadOnly dtpAnreise As New DateTimePicker With {.Location = New Point(130, 58), .Width = 120, .Format = DateTimePickerFormat.Short}
    Private ReadOnly lblAbreise As New Label With {.Location = New Point(12, 92), .AutoSize = True}
    Private ReadOnly dtpAbreise As New DateTimePicker With {.Location = New Point(130, 88), .Width = 120, .Format = DateTimePickerFormat.Short}
    Private ReadOnly btnOK As New Button With {.Location = New Point(216, 124), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(297, 124), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {lblText, lblAnreise, dtpAnreise, lblAbreise, dtpAbreise, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(384, 160)
    End Sub

    ''' <summary>
    ''' Returns False on cancel. After each rejected entry the loop shows the same form again, so
    ''' the dates the user picked are still there.
    ''' </summary>
    Friend Function StartFragAnreise(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Kurzname As String) As Boolean
        Text = Mu.TransText("Späte Anreise")
        lblText.Text = Kurzname & ": " & Mu.TransText("Anreise war am") & " " & Anreise.ToShortDateString & ". " & Mu.TransText("Neue Anreise?")
        lblAnreise.Text = Mu.TransText("Anreise")
        lblAbreise.Text = Mu.TransText("Abreise")
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        ' The new arrival is offered as the working date Cnf.Arbeitsdatum.
        dtpAnreise.Value = Cnf.Arbeitsdatum
        ' A departure on or before the working date would leave no night, so it moves to the next
        ' day. For example, booked 3rd to 5th with working date 5th gives departure 6th.
        dtpAbreise.Value = If(Abreise > Cnf.Arbeitsdatum, Abreise, Cnf.Arbeitsdatum.AddDays(1))
        Do
            If ShowDialog() <> DialogResult.OK Then Return False
            ' Only the date parts are compared, so the same day for both is refused and at least
            ' one night remains.
            If dtpAbreise.Value.Date > dtpAnreise.Value.Date Then Exit Do
            Mel.Message(Mu.TransText("Die Abreise muss nach der Anreise liegen"))
        Loop
        NeueAnreise = dtpAnreise.Value.Date
        NeueAbreise = dtpAbreise.Value.Date
        Return True
    End Function
End Class
