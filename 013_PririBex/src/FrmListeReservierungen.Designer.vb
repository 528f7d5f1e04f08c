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
        Me.btnInSyreRio = New System.Windows.Forms.Button
        Me.rbStorno = New System.Windows.Forms.RadioButton
        Me.rbOhneNr = New System.Windows.Forms.RadioButton
        Me.rbAlle = New System.Windows.Forms.RadioButton
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lvReserv = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'btnInSyreRio
        '
        Me.btnInSyreRio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInSyreRio.Enabled = False
        Me.btnInSyreRio.Location = New System.Drawing.Point(6, 483)
        Me.btnInSyreRio.Name = "btnInSyreRio"
        Me.btnInSyreRio.Size = New System.Drawing.Size(160, 35)
        Me.btnInSyreRio.TabIndex = 18
        Me.btnInSyreRio.Text = "Zeile in SyreRio buchen"
        Me.btnInSyreRio.UseVisualStyleBackColor = True
        '
        'rbStorno
        '
        Me.rbStorno.Location = New System.Drawing.Point(507, 8)
        Me.rbStorno.Name = "rbStorno"
        Me.rbStorno.Size = New System.Drawing.Size(195, 20)
        Me.rbStorno.TabIndex = 16
        Me.rbStorno.Text = "Alle Stornos"
        Me.rbStorno.UseVisualStyleBackColor = True
        '
        'rbOhneNr
        '
        Me.rbOhneNr.Checked = True
        Me.rbOhneNr.Location = New System.Drawing.Point(3, 8)
        Me.rbOhneNr.Name = "rbOhneNr"
        Me.rbOhneNr.Size = New System.Drawing.Size(277, 20)
        Me.rbOhneNr.TabIndex = 15
        Me.rbOhneNr.TabStop = True
        Me.rbOhneNr.Text = "Alle ohne Reservierungsnummer"
        Me.rbOhneNr.UseVisualStyleBackColor = True
        '
        'rbAlle
        '
        Me.rbAlle.Location = New System.Drawing.Point(286, 8)
        Me.rbAlle.Name = "rbAlle"
        Me.rbAlle.Size = New System.Drawing.Size(215, 20)
        Me.rbAlle.TabIndex = 14
        Me.rbAlle.Text = "Alle Anzeigen"
        Me.rbAlle.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(425, 482)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(160, 35)
        Me.btnDelete.TabIndex = 13
        Me.btnDelete.Text = "Zeile Löschen"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(810, 482)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 35)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Beenden"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lvReserv
        '
        Me.lvReserv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvReserv.Location = New System.Drawing.Point(3, 40)
        Me.lvReserv.Name = "lvReserv"
        Me.lvReserv.Size = New System.Drawing.Size(918, 436)
        Me.lvReserv.TabIndex = 10
        Me.lvReserv.UseCompatibleStateImageBehavior = False
        '
        'FrmListeReservierungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(924, 527)
        Me.Controls.Add(Me.btnInSyreRio)
        Me.Controls.Add(Me.rbStorno)
        Me.Controls.Add(Me.rbOhneNr)
        Me.Controls.Add(Me.rbAlle)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvReserv)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmListeReservierungen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Liste der Reservierungen"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnInSyreRio As System.Windows.Forms.Button
    Friend WithEvents rbStorno As System.Windows.Forms.RadioButton
    Friend WithEvents rbOhneNr As System.Windows.Forms.RadioButton
    Friend WithEvents rbAlle As System.Windows.Forms.RadioButton
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lvReserv As System.Windows.Forms.ListView
End Class
