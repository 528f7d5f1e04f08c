<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsFrmMessage
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsFrmMessage))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Meldung = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Einleitung = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Raster1 = New ZenteLor.Raster()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(6, 33)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'Meldung
        '
        Me.Meldung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Meldung.BackColor = System.Drawing.Color.Transparent
        Me.Meldung.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Meldung.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Meldung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Meldung.Location = New System.Drawing.Point(6, 85)
        Me.Meldung.Name = "Meldung"
        Me.Meldung.Size = New System.Drawing.Size(277, 115)
        Me.Meldung.TabIndex = 15
        Me.Meldung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.BackColor = System.Drawing.Color.Transparent
        Me.Button4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(211, 203)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 43)
        Me.Button4.TabIndex = 14
        Me.Button4.UseVisualStyleBackColor = False
        Me.Button4.Visible = False
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        Me.Button3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(143, 203)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(60, 43)
        Me.Button3.TabIndex = 13
        Me.Button3.UseVisualStyleBackColor = False
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button2.BackColor = System.Drawing.Color.Transparent
        Me.Button2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(78, 203)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(60, 43)
        Me.Button2.TabIndex = 12
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(12, 203)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(60, 43)
        Me.Button1.TabIndex = 11
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'Einleitung
        '
        Me.Einleitung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Einleitung.BackColor = System.Drawing.Color.Transparent
        Me.Einleitung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Einleitung.Location = New System.Drawing.Point(55, 33)
        Me.Einleitung.Name = "Einleitung"
        Me.Einleitung.Size = New System.Drawing.Size(228, 48)
        Me.Einleitung.TabIndex = 10
        Me.Einleitung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        '
        'Raster1
        '
        Me.Raster1.AlphaBlending = CType(255, Byte)
        Me.Raster1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Raster1.AnzeigeOhneText = ZenteLor.Raster.eAnzeigeOhneText.Bild_zentriert
        Me.Raster1.AutoTransparency = True
        Me.Raster1.BackColor = System.Drawing.Color.Transparent
        Me.Raster1.BackGradientColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Raster1.BackGradientMainColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Raster1.BackGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.Raster1.BackPathGradient = ZenteLor.Raster.eBackPathGradient.Gradient_von_Links_unten_nach_oben_rechts
        Me.Raster1.BackStyle = ZenteLor.Raster.eBackStyle.Flächig
        Me.Raster1.ButtonGrayScale = False
        Me.Raster1.ButtonText = ""
        Me.Raster1.Clickable = True
        Me.Raster1.ColorType = ZenteLor.Raster.eColorType.Gradient
        Me.Raster1.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.Raster1.EllipseCenterPoint = ZenteLor.Raster.eCenterpoint.Gradient_2
        Me.Raster1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Raster1.FrameColor = System.Drawing.Color.DimGray
        Me.Raster1.FrameGradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.Raster1.FrameSecondColor = System.Drawing.Color.Silver
        Me.Raster1.FrameStyle = ZenteLor.Raster.eStyleFrame.Dicker_Rahmen
        Me.Raster1.FrameWidth = 2
        Me.Raster1.FreeBorder = CType(3, Byte)
        Me.Raster1.Location = New System.Drawing.Point(6, 4)
        Me.Raster1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Raster1.Name = "Raster1"
        Me.Raster1.Picture = Nothing
        Me.Raster1.PictureAlignment = ZenteLor.Raster.eTextAlignment.Links_Mitte
        Me.Raster1.PictureSizeToButton = False
        Me.Raster1.PictureTransparency = ZenteLor.Raster.ePictureTransparency.Transparent_0
        Me.Raster1.Radius = 0
        Me.Raster1.RasterSpalten = 1
        Me.Raster1.RasterZeilen = 1
        Me.Raster1.ShadowColor = System.Drawing.Color.White
        Me.Raster1.ShowPictureInGrayScale = False
        Me.Raster1.SingleButton = True
        Me.Raster1.Size = New System.Drawing.Size(276, 26)
        Me.Raster1.TabIndex = 17
        Me.Raster1.TextAlignment = ZenteLor.Raster.eTextAlignment.Mitte_Mitte
        Me.Raster1.TextShadow = ZenteLor.Raster.eTextShadow.Kein_Schatten
        Me.Raster1.ToucheModus = False
        Me.Raster1.TransparencyColor = System.Drawing.Color.Empty
        '
        'clsFrmMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(287, 255)
        Me.ControlBox = False
        Me.Controls.Add(Me.Raster1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Meldung)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Einleitung)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsFrmMessage"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Meldung As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Einleitung As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Raster1 As ZenteLor.Raster
End Class
