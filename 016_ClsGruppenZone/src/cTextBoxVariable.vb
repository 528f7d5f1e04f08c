' TextBox that stores data-binding details: field name, data type, table, and integer number and
' date format codes. It also stores flags for wrapping and for leaving the element out of
' printing. The Text setter recolours the box from the first character of the new text: text
' starting with "@" turns it yellow, and any other non-empty text turns it yellow-green, which is
' also the colour set by the parameterless constructor. The context menu has no copy of its own
' and is passed straight through to the base control.
Imports System.Drawing

Public Class cTextBoxVariable
    Inherits TextBox

    Private mUmbruch As Boolean = False
    Private mContextMenu As ContextMenu
    Private mNichtDrucken As Boolean = False                                    'Element auf dem Formular ist nicht druckbar (Z.B. für kuriosen Ausdruck)

    Private mFeldname As String = ""
    Private mDatenTyp As String = ""
    Private mTabelle As String = ""
    ''' <summary>
    ''' Both format codes default to 0 and are stored exactly as given; nothing in this class
    ''' interprets them.
    ''' </summary>
    Private mZahlenformat As Integer = 0
    Private mDatumsformat As Integer = 0

    Public Sub New()
        MyBase.New()
        BackColor = Color.YellowGreen
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Null or empty text leaves the colour unchanged, so "@Name" followed by "" stays
            ' yellow. The check must come first because Substring(0, 1) throws on an empty string.
            If Not String.IsNullOrEmpty(Value) Then
                If Value.Substring(0, 1) = "@" Then
                    BackColor = Color.Yellow
                Else
                    BackColor = Color.YellowGreen
                End If
            End If
            MyBase.Text = Value
        End Set
    End Property

    Public Property Datumsformat() As Integer
        Get
            Return mDatumsformat
        End Get
        Set(ByVal Value As Integer)
            mDatumsformat = Value
        End Set
    End Property

    Public Property Zahlenformat() As Integer
        Get
            Return mZahlenformat
        End Get
        Set(ByVal Value As Integer)
            mZahlenformat = Value
        End Set
    End Property

    Public Property Feldname() As String
        Get
            Return mFeldname
        End Get
        Set(ByVal Value As String)
            mFeldname = Value
        End Set
    End Property

    Public Property DatenTyp() As String
        Get
            Return mDatenTyp
        End Get
        Set(ByVal Value As String)
            mDatenTyp = Value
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

    Public Property NichtDrucken() As Boolean
        Get
            Return mNichtDrucken
        End Get
        Set(ByVal Value As Boolean)
            mNichtDrucken = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the parameterless constructor, this one does not set BackColor. The TextBox default
    ''' colour stays until Text is given non-empty text.
    ''' </summary>
    Public Sub New(ByVal MyContextMenu As ContextMenu)
        MyBase.New()
        MyBase.ContextMenu = Nothing
        MyBase.ContextMenu = MyContextMenu
    End Sub

    ''' <summary>
    ''' This getter returns the base control's menu directly rather than a stored field.
    ''' </summary>
    Public Overrides Property ContextMenu() As ContextMenu
        Get
            Return MyBase.ContextMenu
        End Get
        Set(ByVal Value As ContextMenu)
            MyBase.ContextMenu = Value
        End Set
    End Property

    Public Property Umbruch() As Boolean
        Get
            Return mUmbruch
        End Get
        Set(ByVal Value As Boolean)
            mUmbruch = Value
        End Set
    End Property
End Class
