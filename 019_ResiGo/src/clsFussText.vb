''' <summary>
''' Holds one footer text record: an identifier, the long text and a layout number. The
''' parameterless constructor leaves empty strings and layout 1. The string constructor does the
''' same and then loads the matching FussText row, unless Fl.IsLeerStr reports the identifier as
''' empty. The writable properties let clsFussTexte fill instances from its own query without going
''' through this lookup.
''' </summary>
Friend Class clsFussText
    Private mKennung As String
    Private mFussText As String
    Private mLayoutArt As Integer
    Friend Sub New()
        mKennung = ""
        mFussText = ""
        mLayoutArt = 1
    End Sub
    Friend Sub New(ByVal Kennung As String)
        mKennung = ""
        mFussText = ""
        mLayoutArt = 1
        ' An empty identifier skips the query entirely, so Kennung stays empty and the layout
        ' stays 1.
        If Fl.IsLeerStr(Kennung) Then
        Else
            mKennung = Kennung
            LeseFussText()
        End If
    End Sub

    Private Sub LeseFussText()
        Dim ReadSQL As String = "SELECT * FROM FussText WHERE FussText={$};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, mKennung)
        Dim FussTextReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        ' Only the first matching row is used; with no row, the passed identifier and the default
        ' text and layout remain.
        If FussTextReader.Read Then
            mKennung = Fl.GetString("FussText", FussTextReader)
            mFussText = Fl.GetString("LangText", FussTextReader)
            mLayoutArt = Fl.GetInt("LayoutArt", FussTextReader)
        End If
        Con.ReaderClos(FussTextReader)
    End Sub

    Friend Property LayoutArt() As Integer
        Get
            Return (mLayoutArt)
        End Get
        Set(ByVal Value As Integer)
            mLayoutArt = Value
        End Set
    End Property
    Friend Property Kennung() As String
        Get
            Return (mKennung)
        End Get
        Set(ByVal Value As String)
            mKennung = Value
        End Set
    End Property
    Friend Property FussText() As String
        Get
            Return (mFussText)
        End Get
        Set(ByVal Value As String)
            mFussText = Value
        End Set
    End Property
End Class
