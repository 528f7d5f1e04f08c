Imports Microsoft
Imports System.Drawing.Printing
Imports System.Data.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmManagerReport
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Fa and Rep are plain Private fields, not WithEvents. No Handles clause can bind to their
    ''' events, and they are not part of the designer's control set.
    ''' </summary>
    Private Fa As ClsCompanyAdress
    Private Rep As ClsManagerListe

End Class
