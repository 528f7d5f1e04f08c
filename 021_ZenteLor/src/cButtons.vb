' Holds the appearance settings for a set of buttons and keeps them in an ordered, typed list.
' cButtonStyle is a plain record whose public fields and defaults describe one button's text,
' font, background gradient, frame, picture and state. cButtons wraps CollectionBase and stores
' only cButtonStyle items. Callers either let AddNew create and append a default style to fill in,
' or build a style themselves and pass it to Add. They then read styles back by position through
' the default indexer.
#Region " Imports "

Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Text


#End Region

Public Class cButtonStyle
    Public TextAlignment           As Raster.eTextAlignment
    Public mForeColor              As Color
    ''' <summary>
    ''' Declared before Font because field initializers run in order, so Font is built from 8.12
    ''' points; changing FontSize later does not rebuild Font.
    ''' </summary>
    Public FontSize                As Single = 8.12F
    Public Font                    As New Font("Arial", FontSize, FontStyle.Regular, GraphicsUnit.Point, 0)
    Public Text                    As String = ""
    Public TextShadow              As Raster.eTextShadow
    Public ShadowColor             As Color
    Public BackGradientMainColor   As Color
    Public BackGradientColor       As Color
    Public BackPathGradient        As Raster.eBackPathGradient
    Public BackStyle               As Raster.eBackStyle
    Public BackGradientMode        As System.Drawing.Drawing2D.LinearGradientMode
    Public Radius                  As Integer
    Public ButtonGrayScale         As Boolean
    Public CenterPoint             As Raster.eCenterpoint
    Public ColorType               As Raster.eColorType
    Public FrameColor              As Color
    Public FrameSecondColor        As Color
    Public FrameGradientMode       As System.Drawing.Drawing2D.LinearGradientMode
    Public FrameStyle              As Raster.eStyleFrame
    Public FrameWidth              As Integer
    Public FreeBorder              As Integer
    Public PictureSizeToButton     As Boolean = False
    Public PictureSizeToButtonHeight As Boolean = False
    Public PictureAndText          As Boolean = False
    Public Picture                 As Bitmap
    Public PictureInGrayScale      As Boolean = False
    Public PictureAlignment        As Raster.eTextAlignment
    Public AlphaBlending           As Byte = 255
    Public Visible                 As Boolean
    Public Enabled                 As Boolean
    Public Nummer                  As Integer
    Public Tag                     As Object = Nothing

    ''' <summary>
    ''' Reads and writes mForeColor, which is also public, so both routes change the same stored
    ''' color.
    ''' </summary>
    Public Property ForeColor() As Color
        Get
            Return mForeColor
        End Get
        Set(ByVal value As Color)
            mForeColor = value
        End Set
    End Property
End Class

Public Class cButtons : Inherits CollectionBase
    ''' <summary>
    ''' Holds the style most recently created by AddNew; each call replaces it.
    ''' </summary>
    Dim Itm   As  cButtonStyle
    Public Sub New()   ' Klasse als New initialisieren
        List.Clear()
    End Sub
    ''' <summary>
    ''' Creates a style with its field defaults, appends it and returns it so the caller can set its
    ''' fields in place.
    ''' </summary>
    Public Function AddNew() As cButtonStyle
        Itm = New cButtonStyle
        List.Add(Itm)
        Return Itm
    End Function
    Public Sub Add(ByVal value As cButtonStyle) ' Add sichtbar machen
        List.Add(value)
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As cButtonStyle
        Get
            ' An index at or beyond Count returns Nothing instead of throwing, while a negative
            ' index goes on to the underlying list.
            If index < List.Count Then
                Return DirectCast(List.Item(index), cButtonStyle)
            End If
            Return Nothing
        End Get
    End Property
    Public Sub Remove(ByVal value As cButtonStyle) ' Remove sichtbar machen
        List.Remove(value)
    End Sub
    Public Function IndexOf(ByVal value As cButtonStyle) As Integer ' IndexOf sichtbar machen
        ' Matches by reference because cButtonStyle does not override Equals, and gives -1 when
        ' the style is not in the list.
        IndexOf = List.IndexOf(value)
    End Function
End Class
