Imports Gma.QrCodeNet.Encoding
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.IO
Imports ResiGo.Gma.QrCodeNet.Rendering

''' <summary>
''' This class creates a QR code and saves it (using QrCode.Net)
''' </summary>
Public Class clsQRCodeCreate

    Private ReadOnly m_Encoder As QrEncoder
    Private ReadOnly m_Renderer As Renderer
    Private m_QrCode As QrCode

    Public Sub New()
        ' Error correction level H is the highest QR level.
        Me.New(New QrEncoder(ErrorCorrectionLevel.H),
               New Renderer(4))
    End Sub

    Public Sub New(encoder As QrEncoder, renderer As Renderer)
        m_Encoder = encoder
        m_Renderer = renderer
        ' An empty text is encoded up front, so m_QrCode is never Nothing before the first
        ' NewText.
        m_QrCode = m_Encoder.Encode(String.Empty)
    End Sub
    ''' <summary>
    ''' Creates an image from the input text and saves it in a file.
    ''' </summary>
    Public Sub NewText(Text As String, DateiName As String, Size As Integer)

        ' Encoding comes first, so Measure, Draw and the saved file all use the matrix of this
        ' text.
        Me.UpdateQrCodeCache(Text)
        Dim L_Graphics As Graphics
        Using L_Bitmap As New Bitmap(Size, Size)
        L_Graphics = Graphics.FromImage(L_Bitmap)
        Using L_Graphics
        ' The code is scaled to fill the requested Size x Size bitmap.
        Dim L_Seite As Integer = m_Renderer.Measure(m_QrCode.Matrix.Width).Width
        L_Graphics.ScaleTransform(CSng(Size / L_Seite), CSng(Size / L_Seite))
        m_Renderer.Draw(L_Graphics, m_QrCode.Matrix)
        End Using
        ' The file is always written as BMP, whatever extension DateiName carries.
        L_Bitmap.Save(DateiName, ImageFormat.Bmp)
        End Using

    End Sub
    Private Sub UpdateQrCodeCache(Text As String)
        m_QrCode = m_Encoder.Encode(Text)
    End Sub


End Class
