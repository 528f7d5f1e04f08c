' Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.PrintForm (not to be had here): prints an
' image of a form, to the printer, to the print preview, or to the file PrintFileName (PNG).
Imports System.ComponentModel
Imports System.Drawing.Printing

Namespace Microsoft.VisualBasic.PowerPacks.Printing

    Public Class PrintForm
        Inherits Component

        Public Enum PrintOption
            ClientAreaOnly
            FullWindow
        End Enum

        Public Property DocumentName As String = "document"
        Public Property Form As Form
        Public Property PrintAction As PrintAction = PrintAction.PrintToPrinter
        Public Property PrinterSettings As PrinterSettings
        Public Property PrintFileName As String

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub Print()
            Print(Form, PrintOption.FullWindow)
        End Sub

        Public Sub Print(printForm As Form, printFormOption As PrintOption)
            Dim bild As New Bitmap(printForm.Width, printForm.Height)
            printForm.DrawToBitmap(bild, New Rectangle(0, 0, bild.Width, bild.Height))
            If printFormOption = PrintOption.ClientAreaOnly Then
                Dim ursprung As Point = printForm.PointToScreen(Point.Empty) - New Size(printForm.Location)
                Dim client As Bitmap = bild.Clone(New Rectangle(ursprung, printForm.ClientSize), bild.PixelFormat)
                bild.Dispose()
                bild = client
            End If

            If PrintAction = PrintAction.PrintToFile Then
                bild.Save(PrintFileName, Imaging.ImageFormat.Png)
                bild.Dispose()
                Return
            End If

            Dim doc As New PrintDocument With {.DocumentName = DocumentName}
            If PrinterSettings IsNot Nothing Then doc.PrinterSettings = PrinterSettings
            AddHandler doc.PrintPage, Sub(s, e)
                                          Dim r As Rectangle = e.MarginBounds
                                          Dim f As Double = Math.Min(1.0, Math.Min(r.Width / bild.Width, r.Height / bild.Height))
                                          e.Graphics.DrawImage(bild, r.X, r.Y, CInt(bild.Width * f), CInt(bild.Height * f))
                                      End Sub
            If PrintAction = PrintAction.PrintToPreview Then
                Using dlg As New PrintPreviewDialog With {.Document = doc}
                    dlg.ShowDialog()
                End Using
            Else
                doc.Print()
            End If
            bild.Dispose()
        End Sub
    End Class

End Namespace
