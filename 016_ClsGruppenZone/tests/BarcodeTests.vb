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

End Class
