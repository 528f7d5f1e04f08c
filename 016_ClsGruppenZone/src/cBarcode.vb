' Holds the settings for a barcode on a PictureBox: the barcode text, checksum options, narrow bar
' width, height, rotation, ratio, and the table, field and data-type names used for data binding.
' Each property only reads or writes its own private field. No setter validates, converts or
' redraws anything, so whatever code renders the barcode must read these values itself. Every
' field starts at an empty string, False or 0 until it is set.
Imports System.Drawing
Imports System.Windows.Forms

Public Class cBarcode
    Inherits PictureBox

    Private mBarcode As String = ""
    Private mChecksumAdd As Boolean = False
    Private mNarrowBarWidth As Single = 0
    Private mChecksumVisible As Boolean = False
    Private mHeight As Single = 0
    Private mRotation As Integer = 0
    Private mRatio As Integer = 0
    Private mTabelle As String = ""     'Tabelle für Datenbindung
    Private mVariable As String = ""    'Feldname für Datenbindung
    Private mVariableTyp As String = "" 'DatenTyp für Datenbindung
    Private mType As String             'Barcodetype (PDF417, QR Code) Noch nicht verwendet


    'Ich komme hier schon mit Einstiegsfarbe hin
    Public Sub New()
        MyBase.New()
        ' A transparent background lets the parent's background show wherever the control itself
        ' draws nothing.
        BackColor = Color.Transparent
    End Sub

    Public Property Barcode() As String
        Get
            Return mBarcode
        End Get
        Set(ByVal Value As String)
            mBarcode = Value
        End Set
    End Property

    Public Property ChecksumAdd() As Boolean
        Get
            Return mChecksumAdd
        End Get
        Set(ByVal Value As Boolean)
            mChecksumAdd = Value
        End Set
    End Property

    ''' <summary>
    ''' Any Single is accepted, including 0 or negative values, and is stored unchanged.
    ''' </summary>
    Public Property NarrowBarWidth() As Single
        Get
            Return mNarrowBarWidth
        End Get
        Set(ByVal Value As Single)
            mNarrowBarWidth = Value
        End Set
    End Property


    Public Property ChecksumVisible() As Boolean
        Get
            Return mChecksumVisible
        End Get
        Set(ByVal Value As Boolean)
            mChecksumVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' Hoehe only stores mHeight and leaves the control's own Height alone, unlike
    ''' cLinie.LinienBreite, which resizes the control.
    ''' </summary>
    Public Property Hoehe() As Single
        Get
            Return mHeight
        End Get
        Set(ByVal Value As Single)
            mHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' The rotation is kept exactly as given, with no wrap-around, so 450 stays 450 rather than
    ''' becoming 90.
    ''' </summary>
    Public Property Rotation() As Integer
        Get
            Return mRotation
        End Get
        Set(ByVal Value As Integer)
            mRotation = Value
        End Set
    End Property

    Public Property Ratio() As Integer
        Get
            Return mRatio
        End Get
        Set(ByVal Value As Integer)
            mRatio = Value
        End Set
    End Property

    Public Property Tabelle() As String
        Get
            Return mTabelle
        End Get
        Set(ByVal Value As String)
            mTabelle = Value
        End Set
    End Property

    Public Property Feldname() As String
        Get
            Return mVariable
        End Get
        Set(ByVal Value As String)
            mVariable = Value
        End Set
    End Property

    Public Property DatenTyp() As String
        Get
            Return mVariableTyp
        End Get
        Set(ByVal Value As String)
            mVariableTyp = Value
        End Set
    End Property

End Class
