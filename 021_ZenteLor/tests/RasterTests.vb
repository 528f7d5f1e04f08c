Imports Xunit

''' <summary>
''' The frame and gradient colours are each set to one colour, so every pixel check below tests a
''' region's place and not the direction of a blend.
''' </summary>
Public Class RasterTests

    <Fact>
    Public Sub RasterPaintsWithTheSetStyle()
        Dim r As New Global.ZenteLor.Raster With {
            .Size = New Size(120, 30), .BackColor = Color.White, .FreeBorder = 3, .FrameWidth = 2,
            .FrameColor = Color.Blue, .FrameSecondColor = Color.Blue,
            .BackGradientMainColor = Color.Red, .BackGradientColor = Color.Red,
            .ForeColor = Color.Black, .Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold),
            .ButtonText = "MMMM", .TextAlignment = Global.ZenteLor.Raster.eTextAlignment.Links_Mitte}
        Using bmp As New Bitmap(120, 30)
            r.DrawToBitmap(bmp, New Rectangle(0, 0, 120, 30))
            ' FreeBorder stays background, then the frame, then the gradient area.
            Assert.Equal(Color.White.ToArgb, bmp.GetPixel(1, 15).ToArgb)
            ' With FreeBorder 3 and FrameWidth 2, x = 4 is expected to fall inside the frame band,
            ' just after the three background columns.
            Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(4, 15).ToArgb)
            Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(110, 15).ToArgb)
            ' The text stands at the left, after the frame.
            Dim dunkel As Integer = 0
            ' Red has a brightness of 0.5 and black 0, so a threshold of 0.2 counts only the black
            ' text pixels in row 15 between the frame and x = 50.
            For x As Integer = 6 To 50
                If bmp.GetPixel(x, 15).GetBrightness < 0.2 Then dunkel += 1
            Next
            ' More than three dark pixels are required, so a single stray pixel does not pass as
            ' text.
            Assert.True(dunkel > 3, "no text at the left")
        End Using
    End Sub

End Class
