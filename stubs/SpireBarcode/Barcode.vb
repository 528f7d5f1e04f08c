' Stand-in for Spire.Barcode (not served here): draws the QR code of BarcodeSettings.Data with
' ZXing.Net's encoder, X being the module width in millimetres at the settings' resolution. Only
' the members the callers use (no text line is drawn: the callers switch it off).
Imports ZXingEncoder = ZXing.QrCode.Internal.Encoder
Imports ZXingLevel = ZXing.QrCode.Internal.ErrorCorrectionLevel

Namespace Spire.Barcode

    Public Enum BarCodeType
        QRCode
    End Enum

    Public Enum ResolutionType
        UseDpiX
    End Enum

    Public Class BarcodeSettings
        Private Shared sKey As String = ""

        Public Property Data As String = ""
        Public Property Type As BarCodeType = BarCodeType.QRCode
        Public Property ResolutionType As ResolutionType = ResolutionType.UseDpiX
        Public Property DpiX As Integer = 96
        Public Property ShowText As Boolean = True
        Public Property ShowTextOnBottom As Boolean
        Public Property UseAntiAlias As Boolean
        ''' <summary>Module width in millimetres.</summary>
        Public Property X As Single = 1
        ''' <summary>Quiet zone around the code, in modules.</summary>
        Public Property QuietZoneModules As Integer = 2

        ''' <summary>The maker's licence key; kept only, the stand-in has no edition of its own.</summary>
        Public Shared Sub ApplyKey(key As String)
            sKey = key
        End Sub
    End Class

    Public Class BarCodeGenerator
        Private ReadOnly mSettings As BarcodeSettings

        Public Sub New(settings As BarcodeSettings)
            mSettings = settings
        End Sub

        Public Function GenerateImage() As Image
            Dim m = ZXingEncoder.encode(mSettings.Data, ZXingLevel.M).Matrix
            Dim modul As Integer = Math.Max(1, CInt(Math.Round(mSettings.X * mSettings.DpiX / 25.4)))
            Dim rand As Integer = mSettings.QuietZoneModules * modul
            Dim bild As New Bitmap(m.Width * modul + 2 * rand, m.Height * modul + 2 * rand)
            bild.SetResolution(mSettings.DpiX, mSettings.DpiX)
            Using g As Graphics = Graphics.FromImage(bild)
                g.Clear(Color.White)
                For x As Integer = 0 To m.Width - 1
                    For y As Integer = 0 To m.Height - 1
                        If m(x, y) = 1 Then g.FillRectangle(Brushes.Black, rand + x * modul, rand + y * modul, modul, modul)
                    Next
                Next
            End Using
            Return bild
        End Function
    End Class

End Namespace
