''' <summary>
''' Describes a printable document as plain data: the document holds paper size, margins,
''' orientation and areas; each area holds zones, and each zone holds print objects such as text,
''' pictures or lines. Areas, zones and objects all inherit position, size, colour and index from
''' ClsDrObjBasis. The collections are typed wrappers over CollectionBase. Areas and zones can be
''' fetched either by position or by their type enum, and a type lookup returns the first match or
''' Nothing. The classes only store values; deciding what gets drawn and how is left to the code
''' that reads them.
''' </summary>
Friend MustInherit Class ClsDrObjBasis

    ''' <summary>
    ''' Position and size default to 0 and are stored as given, with no unit conversion or range
    ''' check.
    ''' </summary>
    Private mLeft As Integer = 0
    Private mTop As Integer = 0
    Private mWidth As Integer = 0
    Private mHeight As Integer = 0
    Private mForeColor As Color = Color.Black
    Private mIndex As Integer

    Friend Property Index As Integer
        Get
            Return mIndex
        End Get
        Set(ByVal value As Integer)
            mIndex = value
        End Set
    End Property

    Friend Property Height As Integer
        Get
            ' Assigning to the property name sets the getter's return value in VB, so this returns
            ' mHeight; the other getters here work the same way.
            Height = mHeight
        End Get
        Set(ByVal value As Integer)
            mHeight = value
        End Set
    End Property

    Friend Property Width As Integer
        Get
            Width = mWidth
        End Get
        Set(ByVal value As Integer)
            mWidth = value
        End Set
    End Property


    Friend Property Top As Integer
        Get
            Top = mTop
        End Get
        Set(ByVal value As Integer)
            mTop = value
        End Set
    End Property


    Friend Property Left As Integer
        Get
            Left = mLeft
        End Get
        Set(ByVal value As Integer)
            mLeft = value
        End Set
    End Property

    Friend Property Forecolor As Color
        Get
            Forecolor = mForeColor
        End Get
        Set(ByVal value As Color)
            mForeColor = value
        End Set
    End Property

End Class

''' <summary>
''' One printable element. The class stores all fields for every ObjectTyp; which fields matter is
''' decided by the code that reads them.
''' </summary>
Friend Class ClsDruckObject : Inherits ClsDrObjBasis

    Private mObjectTyp As DruckObjectTypen
    Private mText As String = ""
    Private mPictureName As String = ""
    Private mLinienBreite As Integer = 1
    Private mLinienFarbe As Color = Color.Black

    ''' <summary>
    ''' Each new object gets its own Arial 10 point regular Font; the setter just replaces the
    ''' reference.
    ''' </summary>
    Private mFont As Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
    ''' <summary>
    ''' Near means left-aligned for left-to-right text.
    ''' </summary>
    Private mAusrichtung As StringAlignment = StringAlignment.Near
    Private mNoPrintIsVarEmpty As Boolean = False
    Private mStrech As Boolean = False
    ''' <summary>
    ''' Backs TextReal, which is separate from mText; setting one does not change the other.
    ''' </summary>
    Private mRText As String = ""
    Private mVariableIstLeer As Boolean

    Friend Property Strech() As Boolean
        Get
            Strech = mStrech
        End Get
        Set(ByVal value As Boolean)
            mStrech = value
        End Set
    End Property

    Friend Property LinienFarbe() As Color
        Get
            LinienFarbe = mLinienFarbe
        End Get
        Set(ByVal value As Color)
            mLinienFarbe = value
        End Set
    End Property


    Friend Property ObjectTyp() As DruckObjectTypen
        Get
            ObjectTyp = mObjectTyp
        End Get
        Set(ByVal value As DruckObjectTypen)
            mObjectTyp = value
        End Set
    End Property

    Friend Property LinienBreite() As Integer
        Get
            LinienBreite = mLinienBreite
        End Get
        Set(ByVal value As Integer)
            mLinienBreite = value
        End Set
    End Property

    Friend Property Font() As Font
        Get
            Font = mFont
        End Get
        Set(ByVal value As Font)

            mFont = value
        End Set
    End Property

    Friend Property VariableIstLeer() As Boolean
        Get
            VariableIstLeer = mVariableIstLeer
        End Get
        Set(ByVal value As Boolean)
            mVariableIstLeer = value
        End Set
    End Property
    Friend Property TextReal As String
        Get

            TextReal = mRText

        End Get
        Set(ByVal value As String)
            mRText = value
        End Set
    End Property

    Friend Property NoPrintIsVarEmpty() As Boolean
        Get
            NoPrintIsVarEmpty = mNoPrintIsVarEmpty
        End Get
        Set(ByVal value As Boolean)
            mNoPrintIsVarEmpty = value
        End Set
    End Property

    Friend Property Ausrichtung() As StringAlignment
        Get
            Ausrichtung = mAusrichtung
        End Get
        Set(ByVal value As StringAlignment)
            mAusrichtung = value
        End Set
    End Property


    Friend Property PictureName() As String
        Get
            PictureName = mPictureName
        End Get
        Set(ByVal value As String)
            mPictureName = value

        End Set
    End Property
    Friend Property Text() As String
        Get
            Text = mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

End Class

''' <summary>
''' A typed wrapper around CollectionBase's inner list that keeps the original insertion order.
''' </summary>
Friend Class ClsDruckObjekte : Inherits CollectionBase
    Private CItem As ClsDruckObject
    Friend Sub New()
        Me.List.Clear()

    End Sub
    Friend Sub Insert(ByVal Index As Integer, ByVal citem As ClsDruckObject)
        ' The index must lie between 0 and Count, or ArgumentOutOfRangeException is thrown.
        Me.List.Insert(Index, citem)
    End Sub
    ''' <summary>
    ''' Returns -1 when the object is missing; matching is by reference, because ClsDruckObject does
    ''' not override Equals.
    ''' </summary>
    Friend Function IndexOff(ByVal cItem As ClsDruckObject) As Integer
        Return Me.List.IndexOf(cItem)
    End Function
    Friend Sub Add(ByVal cItem As ClsDruckObject)
        Me.List.Add(cItem)
    End Sub
    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsDruckObject
        Get
            ' An index outside 0 to Count-1 throws ArgumentOutOfRangeException.
            Return CType(Me.List.Item(index), ClsDruckObject)
        End Get
    End Property
    Friend Sub Remove(ByVal CItem As ClsDruckObject)
        ' CollectionBase throws ArgumentException when the object is not in the list; otherwise it
        ' removes the first occurrence.
        Me.List.Remove(CItem)
    End Sub
End Class

''' <summary>
''' A zone inside an area. Its object collection is created in the constructor, so Objecte is never
''' Nothing.
''' </summary>
Friend Class ClsDruckZone : Inherits ClsDrObjBasis
    Private mZonenTyp As drZonenTypen
    Private mFrame As Boolean = False
    Private mBackColor As Color = Color.White
    ''' <summary>
    ''' Has no initializer, so it starts as Nothing, whereas ClsDruckObject.PictureName starts as
    ''' "".
    ''' </summary>
    Private mPicture As String
    Private mNichtDrucken As Boolean = False
    Private mObjecte As ClsDruckObjekte
    ''' <summary>
    ''' Seite and Gedruckt start at 0 and False, and only change when other code sets them.
    ''' </summary>
    Private mSeite As Integer = 0
    Private mGedruckt As Boolean = False
    Private mExklusiv As Boolean
    Private mIsZusatzZone As Boolean = False

    Friend Sub New()
        mObjecte = New ClsDruckObjekte
    End Sub

    Friend Property NichtDrucken() As Boolean
        Get
            NichtDrucken = mNichtDrucken
        End Get
        Set(ByVal value As Boolean)
            mNichtDrucken = value
        End Set
    End Property

    Friend Property Seite() As Integer
        Get
            Seite = mSeite
        End Get
        Set(ByVal Value As Integer)
            mSeite = Value
        End Set
    End Property

    Friend Property Picture() As String
        Get
            Return mPicture
        End Get
        Set(ByVal Value As String)
            mPicture = Value
        End Set
    End Property

    Friend Property Exklusiv() As Boolean
        Get
            Exklusiv = mExklusiv
        End Get
        Set(ByVal Value As Boolean)
            mExklusiv = Value
        End Set
    End Property

    Friend Property ZonenTyp() As drZonenTypen
        Get
            Return mZonenTyp
        End Get
        Set(ByVal Value As drZonenTypen)
            mZonenTyp = Value
        End Set
    End Property

    Friend Property Gedruckt() As Boolean
        Get
            Gedruckt = mGedruckt
        End Get
        Set(ByVal Value As Boolean)
            mGedruckt = Value
        End Set
    End Property

    Friend Property IsZusatzZone() As Boolean
        Get
            Return mIsZusatzZone
        End Get
        Set(ByVal Value As Boolean)
            mIsZusatzZone = Value
        End Set
    End Property

    Friend Property BackColor() As Color
        Get
            BackColor = mBackColor
        End Get
        Set(ByVal Value As Color)
            mBackColor = Value
        End Set
    End Property
    Friend Property Frame() As Boolean
        Get
            Frame = mFrame
        End Get
        Set(ByVal Value As Boolean)
            mFrame = Value
        End Set
    End Property
    Friend ReadOnly Property Objecte() As ClsDruckObjekte
        Get
            Objecte = mObjecte
        End Get
    End Property

End Class

Friend Class ClsDruckZonen : Inherits CollectionBase
    Private CItem As ClsDruckZone
    Friend Sub New()
        Me.List.Clear()
    End Sub
    Friend Sub Insert(ByVal index As Integer, ByVal cItem As ClsDruckZone)
        Me.List.Insert(index, cItem)
    End Sub
    Friend Sub Add(ByVal cItem As ClsDruckZone)
        Me.List.Add(cItem)
    End Sub

    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsDruckZone
        Get
            Return CType(Me.List.Item(index), ClsDruckZone)
        End Get
    End Property

    Friend Function IndexOf(ByVal value As ClsDruckZone) As Integer
        Return Me.List.IndexOf(value)
    End Function

    ''' <summary>
    ''' Passing a drZonenTypen value selects this overload; passing an Integer selects the index
    ''' overload. The linear scan returns the first zone of that type, so later zones of the same
    ''' type cannot be reached this way, and Nothing is returned when none match.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal Typ As drZonenTypen) As ClsDruckZone
        Get
            Dim i As ClsDruckZone = Nothing
            ' The loop variable is the class field CItem, so after a lookup that field still holds
            ' the last zone examined.
            For Each CItem In Me.List
                If CItem.ZonenTyp = Typ Then
                    i = CItem
                    Exit For
                End If
            Next CItem
            Return i
        End Get
    End Property

    Friend Sub Remove(ByVal value As ClsDruckZone)
        Me.List.Remove(value)
    End Sub

End Class

''' <summary>
''' An area of the document. Its zone collection is created in the constructor, so Zonen is never
''' Nothing.
''' </summary>
Friend Class ClsDruckBereich : Inherits ClsDrObjBasis
    Private mBereichsTyp As drBereichsTypen
    Private mZonen As ClsDruckZonen
    Friend Sub New()
        mZonen = New ClsDruckZonen
    End Sub
    Friend ReadOnly Property Zonen() As ClsDruckZonen
        Get
            Return mZonen
        End Get
    End Property
    Friend Property BereichsTyp() As drBereichsTypen
        Get
            BereichsTyp = mBereichsTyp
        End Get
        Set(ByVal Value As drBereichsTypen)
            mBereichsTyp = Value
        End Set
    End Property

End Class

''' <summary>
''' Areas can only be added here; there is no Insert or Remove.
''' </summary>
Friend Class ClsDruckBereiche : Inherits CollectionBase
    Private CItem As ClsDruckBereich
    Friend Sub New()
        Me.List.Clear()
    End Sub
    Friend Sub Add(ByVal cItem As ClsDruckBereich)
        Me.List.Add(cItem)
    End Sub
    ''' <summary>
    ''' Returns the first area of the given type, or Nothing when there is none.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal BereichsTyp As drBereichsTypen) As ClsDruckBereich
        Get
            Dim c As ClsDruckBereich
            c = Nothing
            For Each bereich As ClsDruckBereich In Me.List
                If bereich.BereichsTyp = BereichsTyp Then
                    c = bereich
                    Exit For
                End If
            Next bereich
            Return c
        End Get
    End Property

    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsDruckBereich
        Get
            ' List.Item returns Object, which is converted to ClsDruckBereich implicitly on
            ' return; an out-of-range index throws.
            Return Me.List.Item(index)

        End Get
    End Property

End Class

''' <summary>
''' The root of the model. Paper size and margins are plain integers with no checks, and Landscape
''' is only stored: width and height are not swapped here.
''' </summary>
Friend Class ClsDruckDocument

    Private mLandscape As Boolean
    Private mMarginsLeft As Integer
    Private mMarginsRight As Integer
    Private mMarginsTop As Integer
    Private mMarginsBottom As Integer
    Private mPaperSizeHeight As Integer
    Private mPaperSizeWidth As Integer
    Private mBereiche As ClsDruckBereiche
    Private mDocumentTyp As drDocumentenTypen

    Friend Property DocumentTyp As drDocumentenTypen
        Get
            Return mDocumentTyp
        End Get
        Set(ByVal value As drDocumentenTypen)
            mDocumentTyp = value
        End Set
    End Property

    Friend Sub New()
        ' The area collection is created once here, so Bereiche is never Nothing.
        mBereiche = New ClsDruckBereiche
    End Sub

    Friend ReadOnly Property Bereiche() As ClsDruckBereiche
        Get
            Return mBereiche
        End Get
    End Property
    Friend Property PaperSizeHeight() As Integer
        Get
            Return mPaperSizeHeight
        End Get
        Set(ByVal value As Integer)
            mPaperSizeHeight = value
        End Set
    End Property

    Friend Property PaperSizeWidth() As Integer
        Get
            Return mPaperSizeWidth
        End Get
        Set(ByVal value As Integer)
            mPaperSizeWidth = value
        End Set
    End Property

    Friend Property MarginsLeft() As Integer
        Get
            Return mMarginsLeft
        End Get
        Set(ByVal value As Integer)
            mMarginsLeft = value
        End Set
    End Property

    Friend Property MarginsRight() As Integer
        Get
            Return mMarginsRight
        End Get
        Set(ByVal value As Integer)
            mMarginsRight = value
        End Set
    End Property
    Friend Property MarginsTop() As Integer
        Get
            Return mMarginsTop
        End Get
        Set(ByVal value As Integer)
            mMarginsTop = value
        End Set
    End Property

    Friend Property MarginsBottom() As Integer
        Get
            Return mMarginsBottom
        End Get
        Set(ByVal value As Integer)
            mMarginsBottom = value
        End Set
    End Property

    Friend Property Landscape() As Boolean
        Get
            Return mLandscape
        End Get
        Set(ByVal value As Boolean)
            mLandscape = value
        End Set
    End Property

End Class
