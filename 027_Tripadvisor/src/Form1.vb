Imports System.Windows.Forms
''' <summary>
''' Has no code of its own; Main in ModTripadvisor never opens it.
''' </summary>
Public Class Form1

End Class
