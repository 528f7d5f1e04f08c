Imports System.IO
Imports System.Reflection

''' <summary>
''' The runner the tests start from a patch folder, as ResiGoPatch.exe is started there, with the
''' path of the install's ResiGo.exe: it shows FrmPatch, whose Load reads the texts beside it and
''' looks for the install by its own search; where that opens the search box, it searches as the
''' user does (Suchen, the path typed into the file dialog, Open). Then it presses Start, closes a
''' message box that comes up (keeping its text) and writes what the window shows to Ergebnis.txt:
''' lblAktion, lblError when shown, the message.
''' </summary>
Friend Module LaufModul

    Private Const Privat As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Friend Sub Main(ByVal args() As String)
        Dim Form As New FrmPatch
        Dim Meldung As String = ""
        Dim Uhr As New Timer With {.Interval = 100}
        AddHandler Uhr.Tick, Sub()
                                 Dim Dialog As Form = CType(GetType(FileDialog).GetField("form", Privat).GetValue(Form.OpenFileDialog1), Form)
                                 If Dialog IsNot Nothing AndAlso Dialog.Visible Then
                                     CType(GetType(FileDialog).GetField("fileNameComboBox", Privat).GetValue(Form.OpenFileDialog1), ComboBox).Text = args(0)
                                     CType(GetType(FileDialog).GetField("openSaveButton", Privat).GetValue(Form.OpenFileDialog1), Button).PerformClick()
                                 End If
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                     If f.GetType.Name = "MessageBoxForm" Then
                                         Meldung = CStr(f.GetType.GetField("msgbox_text", Privat).GetValue(f))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        AddHandler Form.Shown, Sub()
                                   Uhr.Start()
                                   If Form.gbSuche.Visible Then Form.btnSuche.PerformClick()
                                   Form.btnStart.PerformClick()
                                   File.WriteAllLines(Path.Combine(Application.StartupPath, "Ergebnis.txt"),
                                                      {Form.lblAktion.Text, If(Form.lblError.Visible, Form.lblError.Text, ""), Meldung})
                                   Form.Close()
                               End Sub
        Application.Run(Form)
    End Sub

End Module
