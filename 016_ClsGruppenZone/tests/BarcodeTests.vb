Imports Xunit

Public Class BarcodeTests

    ''' A stored EAN-13 object is drawn again from its settings, also when its check digit is not to be
    ''' added: AddCtlBarcode reads ChecksumAdd before it picks 12 or 13 digits.
    <Fact>
    Public Sub Ean13IsDrawnWithAndWithoutItsCheckDigit()
        Dim Zone As New cGruppenZone
        For Each MitPruefziffer In {True, False}
            Dim Ctl As New cBarcode
            Ctl.Barcode = "EAN13"
            Ctl.ChecksumAdd = MitPruefziffer
            Ctl.NarrowBarWidth = 2
            Ctl.Height = 72
            Ctl.Rotation = 90
            Zone.AddCtlBarcode(Ctl)
            Assert.NotNull(Ctl.Image)
            Assert.True(Ctl.Image.Height > Ctl.Image.Width)
            Assert.True(Zone.Druckobjekte.Contains(Ctl))
        Next
    End Sub

    ''' A stored picture object whose file is no longer there, neither at its path nor in Layouts, is
    ''' still added when the layout is loaded, without an image.
    <Fact>
    Public Sub PictureWhoseFileIsGoneIsAddedWithoutImage()
        Dim Zone As New cGruppenZone
        Dim Ctl As New cPictureBox
        Ctl.Picture = "C:\Bilder\nicht-mehr-da.png"
        Zone.AddCtlPicture(Ctl)
        Assert.Null(Ctl.Image)
        Assert.True(Zone.Druckobjekte.Contains(Ctl))
    End Sub

End Class
