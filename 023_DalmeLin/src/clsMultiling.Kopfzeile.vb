''' <summary>
''' Holds the header colour and font settings for lists and views, together with text helpers. The
''' colours are exposed only through the read-only CurColor properties, and nothing in this file
''' writes the colour fields. The header font name and size can be read and set. TransText and
''' PrintTextReplaceSC both hand their input back unchanged. Main depends on TransText for its error
''' texts, which therefore appear exactly as written in the source.
''' </summary>
Public Class clsMultiling
#Region "Deklarationen und Properties"
    Const cConst_GutKlaTextStyle As Integer = 100000   'Gutkla = Guter Klartext

    Private mHeaderTextColorBackR As Integer 'Kopfzeile Werteliste und Ansicht
    Private mHeaderTextColorBackG As Integer
    Private mHeaderTextColorBackB As Integer
    Private mHeaderTextColorR As Integer 'Kopfzeile Textfarbe der Überschriften
    Private mHeaderTextColorG As Integer
    Private mHeaderTextColorB As Integer
    Private mHeaderFont As String 'Kopfzeile Werteliste
    Private mHeaderFontSize As Integer


    ''' <summary>
    ''' The CurColorBack properties return the header background RGB parts, and the CurColor
    ''' properties the header text RGB parts.
    ''' </summary>
    Public ReadOnly Property CurColorBackR() As Integer 'Standard Farbsystem Hintergrund
        Get
            CurColorBackR = mHeaderTextColorBackR
        End Get
    End Property
    Public ReadOnly Property CurColorBackG() As Integer
        Get
            CurColorBackG = mHeaderTextColorBackG
        End Get
    End Property
    Public ReadOnly Property CurColorBackB() As Integer
        Get
            CurColorBackB = mHeaderTextColorBackB
        End Get
    End Property

    Public ReadOnly Property CurColorR() As Integer 'Standard Farbsystem Text
        Get
            CurColorR = mHeaderTextColorR
        End Get
    End Property
    Public ReadOnly Property CurColorG() As Integer
        Get
            CurColorG = mHeaderTextColorG
        End Get
    End Property
    Public ReadOnly Property CurColorB() As Integer
        Get
            CurColorB = mHeaderTextColorB
        End Get
    End Property

    Public Property HeaderFont() As String 'Kopfzeile Schriftart
        Get
            HeaderFont = mHeaderFont
        End Get
        Set(ByVal Value As String)
            mHeaderFont = Value
        End Set
    End Property

    Public Property HeaderFontSize() As Integer 'Kopfzeile Schriftgröße
        Get
            HeaderFontSize = mHeaderFontSize
        End Get
        Set(ByVal Value As Integer)
            mHeaderFontSize = Value
        End Set
    End Property

#End Region

#Region "Abdrucktext, GutKla, Uebersetzung"
    ''' <summary>
    ''' Returns the string it was given, so callers get their own text back.
    ''' </summary>
    Public Function PrintTextReplaceSC(ByVal S As String) As String
        Return S
    End Function

    '******************************************************************'
    ' Gibt die Übersetzung des Ausgangstexts zurück
    ' SourceText = Originaltext
    '******************************************************************'
    Public Function TransText(ByVal SourceText As String) As String
        ' Returns the source text itself, so TransText("Fehlermeldung") yields "Fehlermeldung"
        ' whatever the current language.
        Dim vLRetMsg As String

        vLRetMsg = SourceText
        Return vLRetMsg
    End Function


#End Region

End Class
