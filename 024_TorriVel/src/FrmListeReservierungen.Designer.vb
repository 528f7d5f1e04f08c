<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmListeReservierungen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmListeReservierungen))
        Me.lvReserv = New System.Windows.Forms.ListView()
        Me.lvZusatz = New System.Windows.Forms.ListView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.rbAlle = New System.Windows.Forms.RadioButton()
        Me.rbOhneNr = New System.Windows.Forms.RadioButton()
        Me.rbStorno = New System.Windows.Forms.RadioButton()
        Me.rbModifited = New System.Windows.Forms.RadioButton()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.btnInResiGo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvReserv
        '
        Me.lvReserv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvReserv.Location = New System.Drawing.Point(3, 42)
        Me.lvReserv.Name = "lvReserv"
        Me.lvReserv.Size = New System.Drawing.Size(918, 351)
        Me.lvReserv.TabIndex = 0
        Me.lvReserv.UseCompatibleStateImageBehavior = False
        '
        'lvZusatz
        '
        Me.lvZusatz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvZusatz.Location = New System.Drawing.Point(7, 399)
        Me.lvZusatz.Name = "lvZusatz"
        Me.lvZusatz.Size = New System.Drawing.Size(511, 121)
        Me.lvZusatz.TabIndex = 1
        Me.lvZusatz.UseCompatibleStateImageBehavior = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(810, 484)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 35)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Beenden"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(524, 485)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(160, 35)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "Zeile Löschen"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'rbAlle
        '
        Me.rbAlle.Location = New System.Drawing.Point(286, 10)
        Me.rbAlle.Name = "rbAlle"
        Me.rbAlle.Size = New System.Drawing.Size(215, 20)
        Me.rbAlle.TabIndex = 5
        Me.rbAlle.Text = "Alle Anzeigen"
        Me.rbAlle.UseVisualStyleBackColor = True
        '
        'rbOhneNr
        '
        Me.rbOhneNr.Checked = True
        Me.rbOhneNr.Location = New System.Drawing.Point(3, 10)
        Me.rbOhneNr.Name = "rbOhneNr"
        Me.rbOhneNr.Size = New System.Drawing.Size(277, 20)
        Me.rbOhneNr.TabIndex = 6
        Me.rbOhneNr.TabStop = True
        Me.rbOhneNr.Text = "Alle ohne Reservierungsnummer"
        Me.rbOhneNr.UseVisualStyleBackColor = True
        '
        'rbStorno
        '
        Me.rbStorno.Location = New System.Drawing.Point(507, 10)
        Me.rbStorno.Name = "rbStorno"
        Me.rbStorno.Size = New System.Drawing.Size(195, 20)
        Me.rbStorno.TabIndex = 7
        Me.rbStorno.Text = "Alle Stornos"
        Me.rbStorno.UseVisualStyleBackColor = True
        '
        'rbModifited
        '
        Me.rbModifited.Location = New System.Drawing.Point(725, 12)
        Me.rbModifited.Name = "rbModifited"
        Me.rbModifited.Size = New System.Drawing.Size(195, 20)
        Me.rbModifited.TabIndex = 8
        Me.rbModifited.Text = "Alle Veränderungen"
        Me.rbModifited.UseVisualStyleBackColor = True
        '
        'btnInResiGo
        '
        Me.btnInResiGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInResiGo.Enabled = False
        Me.btnInResiGo.Location = New System.Drawing.Point(524, 399)
        Me.btnInResiGo.Name = "btnInResiGo"
        Me.btnInResiGo.Size = New System.Drawing.Size(160, 35)
        Me.btnInResiGo.TabIndex = 9
        Me.btnInResiGo.Text = "Zeile in ResiGo buchen"
        Me.btnInResiGo.UseVisualStyleBackColor = True
        '
        'FrmListeReservierungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(924, 527)
        Me.Controls.Add(Me.btnInResiGo)
        Me.Controls.Add(Me.rbModifited)
        Me.Controls.Add(Me.rbStorno)
        Me.Controls.Add(Me.rbOhneNr)
        Me.Controls.Add(Me.rbAlle)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvZusatz)
        Me.Controls.Add(Me.lvReserv)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmListeReservierungen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Liste der Reservierungen"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvReserv As System.Windows.Forms.ListView
    Friend WithEvents lvZusatz As System.Windows.Forms.ListView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents rbAlle As System.Windows.Forms.RadioButton
    Friend WithEvents rbOhneNr As System.Windows.Forms.RadioButton
    Friend WithEvents rbStorno As System.Windows.Forms.RadioButton
    Friend WithEvents rbModifited As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnInResiGo As System.Windows.Forms.Button
End Class
