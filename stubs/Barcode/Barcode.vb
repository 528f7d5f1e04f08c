' Stand-in for Lesnikowski.Barcode (not served here), with only the members that 016_ClsGruppenZone
' calls. The bars come from ZXing.Net's one-dimensional writers; this file scales them to
' NarrowBarWidth and Height, writes the number below and rotates the picture.
' EAN-13 and EAN-8 take 12 or 7 digits when ChecksumAdd is True (the check digit is then computed),
' otherwise 13 or 8 digits whose last one is the check digit, which ZXing.Net verifies; a number of
' another length is refused when it is set.
Namespace Lesnikowski.Barcode

    Public Enum RotationType
        NoRotation
        Rotate90
        Rotate180
        Rotate270
    End Enum

    Public MustInherit Class BaseBarcode
        Private mNumber As String = ""

        Public Property ChecksumAdd As Boolean = True
        Public Property ChecksumVisible As Boolean = True
        Public Property NarrowBarWidth As Single = 1
        Public Property Height As Integer = 50
        Public Property Rotation As RotationType = RotationType.NoRotation

        Public Property Number As String
            Get
                Return mNumber
            End Get
            Set(ByVal value As String)
                PruefeNummer(value)
                mNumber = value
            End Set
        End Property

        ''' Refuses a number that this kind of code cannot take.
        Protected Overridable Sub PruefeNummer(ByVal value As String)
        End Sub

        ''' The digits or characters that are encoded, with the check character where one is added.
        Protected MustOverride Function Inhalt() As String

        ''' The text written below the bars.
        Protected Overridable Function Klartext() As String
            Return Inhalt()
        End Function

        Protected MustOverride Function Writer() As ZXing.OneD.OneDimensionalCodeWriter

        Public Function Render() As Image
            Dim Bits As Boolean() = Writer().encode(Inhalt())
            Dim Modul As Single = Math.Max(NarrowBarWidth, 1)
            Dim Rand As Integer = CInt(10 * Modul)
            Dim Breite As Integer = CInt(Bits.Length * Modul) + Rand * 2
            Dim Hoehe As Integer = Math.Max(Height, 10)
            Dim Bild As New Bitmap(Breite, Hoehe)
            Using g As Graphics = Graphics.FromImage(Bild), Schrift As New Font("Arial", Math.Max(Hoehe \ 6, 6), GraphicsUnit.Pixel)
                g.Clear(Color.White)
                Dim Textzeile As Integer = CInt(Schrift.GetHeight(g))
                For i As Integer = 0 To Bits.Length - 1
                    If Bits(i) Then g.FillRectangle(Brushes.Black, Rand + i * Modul, 0, Modul, Hoehe - Textzeile)
                Next
                Dim Format As New StringFormat With {.Alignment = StringAlignment.Center}
                g.DrawString(Klartext(), Schrift, Brushes.Black, New RectangleF(0, Hoehe - Textzeile, Breite, Textzeile), Format)
            End Using
            Select Case Rotation
                Case RotationType.Rotate90 : Bild.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case RotationType.Rotate180 : Bild.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case RotationType.Rotate270 : Bild.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            Return Bild
        End Function
    End Class

    ''' EAN-13 and EAN-8: Laenge is the number of digits including the check digit.
    Public MustInherit Class BarcodeEAN
        Inherits BaseBarcode

        Protected MustOverride ReadOnly Property Laenge As Integer

        Protected Overrides Sub PruefeNummer(ByVal value As String)
            Dim Soll As Integer = If(ChecksumAdd, Laenge - 1, Laenge)
            If value Is Nothing OrElse value.Length <> Soll OrElse Not value.All(AddressOf Char.IsDigit) Then
                Throw New ArgumentException("The number must have " & Soll & " digits.", "Number")
            End If
        End Sub

        Protected Overrides Function Inhalt() As String
            If Number.Length = Laenge Then Return Number
            ' Modulo 10 with weights 3 and 1, counted from the right.
            Dim Summe As Integer = 0
            For i As Integer = 0 To Number.Length - 1
                Summe += (AscW(Number(Number.Length - 1 - i)) - 48) * If(i Mod 2 = 0, 3, 1)
            Next
            Return Number & ((10 - Summe Mod 10) Mod 10).ToString
        End Function

        Protected Overrides Function Klartext() As String
            If ChecksumVisible Then Return Inhalt()
            Return Inhalt().Substring(0, Laenge - 1)
        End Function
    End Class

    Public Class BarcodeEAN13
        Inherits BarcodeEAN

        Protected Overrides ReadOnly Property Laenge As Integer = 13

        Protected Overrides Function Writer() As ZXing.OneD.OneDimensionalCodeWriter
            Return New ZXing.OneD.EAN13Writer
        End Function
    End Class

    Public Class BarcodeEAN8
        Inherits BarcodeEAN

        Protected Overrides ReadOnly Property Laenge As Integer = 8

        Protected Overrides Function Writer() As ZXing.OneD.OneDimensionalCodeWriter
            Return New ZXing.OneD.EAN8Writer
        End Function
    End Class

    Public Class Barcode39
        Inherits BaseBarcode

        Private Const Zeichen As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"

        ' With ChecksumAdd the modulo 43 check character is appended.
        Protected Overrides Function Inhalt() As String
            If Not ChecksumAdd Then Return Number
            Dim Summe As Integer = 0
            For Each c As Char In Number
                Summe += Zeichen.IndexOf(Char.ToUpperInvariant(c))
            Next
            Return Number & Zeichen(Summe Mod 43)
        End Function

        Protected Overrides Function Klartext() As String
            Return If(ChecksumVisible, Inhalt(), Number)
        End Function

        Protected Overrides Function Writer() As ZXing.OneD.OneDimensionalCodeWriter
            Return New ZXing.OneD.Code39Writer
        End Function
    End Class

    ' Code 128 always carries its check character inside the bars; it is never written as text.
    Public Class Barcode128
        Inherits BaseBarcode

        Protected Overrides Function Inhalt() As String
            Return Number
        End Function

        Protected Overrides Function Writer() As ZXing.OneD.OneDimensionalCodeWriter
            Return New ZXing.OneD.Code128Writer
        End Function
    End Class

End Namespace
