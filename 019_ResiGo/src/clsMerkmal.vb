''' <summary>
''' Data holder for one feature entry: its name, the picture file path from the database, the loaded
''' Image and a flag telling whether that Image is usable. clsMerkmale.LoadPictures sets Picture and
''' IsPicture, and its GetImage returns Picture only when IsPicture is True.
''' </summary>
Friend Class clsMerkmal
    Private mMerkmal As String
    Private mPictureDatei As String
    Private mPicture As Image
    ''' <summary>
    ''' Stays False until a picture load succeeds, so Picture should only be relied on when this is
    ''' True.
    ''' </summary>
    Private mIsPicture As Boolean
    Public Sub New()
        mMerkmal = ""
        mPictureDatei = ""
        mPicture = Nothing
        mIsPicture = False
    End Sub
    Friend Property Merkmal() As String
        Get
            Return (mMerkmal)
        End Get
        Set(ByVal Value As String)
            mMerkmal = Value
        End Set
    End Property
    Friend Property PictureDatei() As String
        Get
            Return (mPictureDatei)
        End Get
        Set(ByVal Value As String)
            mPictureDatei = Value
        End Set
    End Property
    Friend Property Picture() As Image
        Get
            Return (mPicture)
        End Get
        Set(ByVal Value As Image)
            mPicture = Value
        End Set
    End Property
    Friend Property IsPicture() As Boolean
        Get
            Return (mIsPicture)
        End Get
        Set(ByVal Value As Boolean)
            mIsPicture = Value
        End Set
    End Property
End Class
