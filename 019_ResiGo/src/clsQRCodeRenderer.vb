Imports System.Drawing.Imaging
Imports Gma.QrCodeNet.Encoding

Namespace Gma.QrCodeNet.Rendering

    ''' <summary>
    ''' Draws a QR code's module matrix (for clsQRCodeCreate): each module ModuleSize pixels, black
    ''' on white, with a quiet zone of QuietZoneModules modules around it.
    ''' </summary>
    Public Class Renderer

        Private ReadOnly mModuleSize As Integer
        Private Const QuietZoneModules As Integer = 4

        Public Sub New(ByVal ModuleSize As Integer)
            mModuleSize = ModuleSize
        End Sub

        ''' <summary>The size of the picture of a matrix of this width.</summary>
        Public Function Measure(ByVal MatrixWidth As Integer) As Size
            Dim seite As Integer = (MatrixWidth + 2 * QuietZoneModules) * mModuleSize
            Return New Size(seite, seite)
        End Function

        Public Sub Draw(ByVal g As Graphics, ByVal Matrix As BitMatrix)
            Dim groesse As Size = Measure(Matrix.Width)
            g.FillRectangle(Brushes.White, 0, 0, groesse.Width, groesse.Height)
            Dim rand As Integer = QuietZoneModules * mModuleSize
            For x As Integer = 0 To Matrix.Width - 1
                For y As Integer = 0 To Matrix.Height - 1
                    If Matrix(x, y) Then g.FillRectangle(Brushes.Black, rand + x * mModuleSize, rand + y * mModuleSize, mModuleSize, mModuleSize)
                Next
            Next
        End Sub

        Public Sub CreateImageFile(ByVal Matrix As BitMatrix, ByVal FileName As String, ByVal Format As ImageFormat)
            Dim groesse As Size = Measure(Matrix.Width)
            Using bild As New Bitmap(groesse.Width, groesse.Height)
                Using g As Graphics = Graphics.FromImage(bild)
                    Draw(g, Matrix)
                End Using
                bild.Save(FileName, Format)
            End Using
        End Sub
    End Class

End Namespace
