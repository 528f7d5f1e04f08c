''' <summary>
''' Holds one address as seven independent string properties (Kurzname, PLZ, Ort, Nation, Bundesland
''' and the short forms NationKurz and BundeslandKurz). Each property passes its value straight to
''' and from its backing field, with no validation, trimming or length check. Every backing field
''' starts as an empty string, so a new instance reads as "" rather than Nothing until a caller
''' assigns Nothing explicitly.
''' </summary>
Friend Class clsAdresseNeu
    Private mKurzname As String = ""
    Private mPLZ As String = ""
    Private mOrt As String = ""
    Private mNation As String = ""
    Private mBundesland As String = ""
    Private mNationKurz As String = ""
    Private mBundeslandKurz As String = ""

    Public Property Kurzname() As String
        Get
            Return mKurzname
        End Get
        Set(ByVal value As String)
            mKurzname = value
        End Set
    End Property

    Public Property PLZ() As String
        Get
            Return mPLZ
        End Get
        Set(ByVal value As String)
            mPLZ = value
        End Set
    End Property

    Public Property Ort() As String
        Get
            Return mOrt
        End Get
        Set(ByVal value As String)
            mOrt = value
        End Set
    End Property

    Public Property Nation() As String
        Get
            Return mNation
        End Get
        Set(ByVal value As String)
            mNation = value
        End Set
    End Property

    Public Property Bundesland() As String
        Get
            Return mBundesland
        End Get
        Set(ByVal value As String)
            mBundesland = value
        End Set
    End Property

    Public Property NationKurz() As String
        Get
            Return mNationKurz
        End Get
        Set(ByVal value As String)
            mNationKurz = value
        End Set
    End Property


    Public Property BundeslandKurz() As String
        Get
            Return mBundeslandKurz
        End Get
        Set(ByVal value As String)
            mBundeslandKurz = value
        End Set
    End Property

End Class
