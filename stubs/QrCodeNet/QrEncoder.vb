' Stand-in for Gma.QrCodeNet.Encoding (the QrCode.Net encoder, not served here): encodes the text
' with ZXing.Net's QR encoder and hands the module matrix on as a BitMatrix. Only the members the
' callers use.
Imports ZXingEncoder = ZXing.QrCode.Internal.Encoder
Imports ZXingLevel = ZXing.QrCode.Internal.ErrorCorrectionLevel

Namespace Gma.QrCodeNet.Encoding

    Public Enum ErrorCorrectionLevel
        L
        M
        Q
        H
    End Enum

    Public Class QrEncoder
        Private ReadOnly mLevel As ErrorCorrectionLevel

        Public Sub New()
            Me.New(ErrorCorrectionLevel.M)
        End Sub

        Public Sub New(level As ErrorCorrectionLevel)
            mLevel = level
        End Sub

        Public ReadOnly Property ErrorCorrectionLevel As ErrorCorrectionLevel
            Get
                Return mLevel
            End Get
        End Property

        Public Function Encode(content As String) As QrCode
            Dim stufe As ZXingLevel
            Select Case mLevel
                Case ErrorCorrectionLevel.L : stufe = ZXingLevel.L
                Case ErrorCorrectionLevel.M : stufe = ZXingLevel.M
                Case ErrorCorrectionLevel.Q : stufe = ZXingLevel.Q
                Case Else : stufe = ZXingLevel.H
            End Select
            Dim code = ZXingEncoder.encode(If(content, ""), stufe)
            Dim m = code.Matrix
            Dim bits As New BitMatrix(m.Width)
            For x As Integer = 0 To m.Width - 1
                For y As Integer = 0 To m.Height - 1
                    bits(x, y) = (m(x, y) = 1)
                Next
            Next
            Return New QrCode(bits)
        End Function
    End Class

    Public Class QrCode
        Public ReadOnly Property Matrix As BitMatrix

        Public Sub New(matrix As BitMatrix)
            Me.Matrix = matrix
        End Sub
    End Class

    ''' <summary>The QR modules: True is a dark module; (i, j) is column, row.</summary>
    Public Class BitMatrix
        Private ReadOnly mBits(,) As Boolean

        Public Sub New(width As Integer)
            ReDim mBits(width - 1, width - 1)
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return mBits.GetLength(0)
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return mBits.GetLength(1)
            End Get
        End Property

        Default Public Property Item(i As Integer, j As Integer) As Boolean
            Get
                Return mBits(i, j)
            End Get
            Set(value As Boolean)
                mBits(i, j) = value
            End Set
        End Property
    End Class

End Namespace
