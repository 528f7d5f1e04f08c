' The controls that frmTSEMain's designer (InitializeComponent) creates and that no field declared,
' declared as the designer declares them, and the constructor as the designer makes it.
Partial Public Class frmTSEMain

    ''' <summary>
    ''' InitializeComponent has to run first, because it builds the controls below and assigns them
    ''' to these fields. The ReDim then gives proTexte 23 entries, indices 0 to 22; the other
    ''' partial file reads entries 0, 5, 6 and 18, all inside that range. Each entry stays Nothing
    ''' until SetProTexte fills it, and RegistrationECR calls Replace on an entry, so SetProTexte
    ''' has to run before such calls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The texts SetProTexte fills (0 to 22).
        ReDim proTexte(22)
    End Sub

    ''' <summary>
    ''' InitializeComponent assigns every field in this list. WithEvents lets handlers elsewhere in
    ''' the class bind to a control with a Handles clause, and Visual Basic moves that binding to
    ''' the new object whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents btnConPath As System.Windows.Forms.Button
    Friend WithEvents btnSigstart As System.Windows.Forms.Button
    Friend WithEvents btnWorkRefresh As System.Windows.Forms.Button
    Friend WithEvents btnWrokRegistration As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents lblExport As System.Windows.Forms.Label
    ''' <summary>
    ''' Panels, group boxes and tab pages only hold and lay out the other controls. Removing a field
    ''' here also means removing it from InitializeComponent, or the class stops compiling.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
End Class
