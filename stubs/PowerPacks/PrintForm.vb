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
            ' Mono's DrawToBitmap draws a control without its children, so the image is drawn control
            ' by control over the form's background, each visible one over its parent, the bottom one
            ' first. There is no window frame to draw here, so both options give the client area.
            Dim bild As New Bitmap(printForm.ClientSize.Width, printForm.ClientSize.Height)
            Using g As Graphics = Graphics.FromImage(bild)
                g.Clear(printForm.BackColor)
            End Using
            ZeichneKinder(printForm, bild, Point.Empty)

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

        Private Shared Sub ZeichneKinder(c As Control, bild As Bitmap, ursprung As Point)
            For i As Integer = c.Controls.Count - 1 To 0 Step -1
                Dim k As Control = c.Controls(i)
                If Not k.Visible Then Continue For
                Dim ort As Point = ursprung + New Size(k.Location)
                k.DrawToBitmap(bild, New Rectangle(ort, k.Size))
                ZeichneKinder(k, bild, ort)
            Next
        End Sub
    End Class

End Namespace
