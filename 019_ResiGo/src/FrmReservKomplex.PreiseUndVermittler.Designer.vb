Partial Class FrmReservKomplex
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbSteuerNrFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents lblSonderpreis As System.Windows.Forms.Label
    Friend WithEvents cbVermittler As System.Windows.Forms.ComboBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents cbVermittler1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblGesamtTotalSonder As System.Windows.Forms.Label
    Friend WithEvents lblSchnittpreisSonder As System.Windows.Forms.Label
    Friend WithEvents lblGesamtTotal As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents lblSchnittpreis As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btmKreditkarteFirma As System.Windows.Forms.Button
    Friend WithEvents Label94 As System.Windows.Forms.Label
End Class
