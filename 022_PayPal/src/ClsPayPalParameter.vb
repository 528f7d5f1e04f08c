Imports System.IO

''' <summary>
''' Start-up state of the PayPal program, as the channel programs keep theirs (clsWEBParameter,
''' clsDirs21Parameter): the data folder, the hotel and system database connections, the language
''' of the current culture and the error flag of the global error handler.
''' </summary>
Friend Class ClsPayPalParameter
    Private mPath As String
    Private mConSYS As ConODBC
    Private mConDB As ConODBC
    Private mErrorBehandelt As Boolean = False
    Private mStatusDB As String = ""
    Private mStatusSysDB As String = ""
    Private mSprachen As clsSprachen
    Private mUsersprache As Integer
    Private mSystemSpracheNummer As Integer = 0
    Private mSystemSpracheDisplay As String = ""
    Private mNationKurzZeichen As String = ""

    ''' <summary>
    ''' The data folder is the program folder, or the first line of its NetDrive.Dat; it ends with
    ''' "\" so that file names are appended directly. Both connections are opened here; on failure
    ''' the error text is in StatusSysDB or StatusDB.
    ''' </summary>
    Friend Sub New()
        mPath = Application.StartupPath
        If Not mPath.EndsWith("\") Then mPath &= "\"
        If File.Exists(mPath & "NetDrive.Dat") Then
            Dim sr As New StreamReader(mPath & "NetDrive.Dat")
            Dim Zeile As String = sr.ReadLine
            sr.Close()
            If Zeile <> "" Then
                mPath = Zeile
                If Not mPath.EndsWith("\") Then mPath &= "\"
            End If
        End If

        If MakeConectionSys() AndAlso MakeConectionDB() Then
            mSprachen = New clsSprachen
            NationSymbole()
        End If
    End Sub

    Friend ReadOnly Property ConDB() As ConODBC
        Get
            Return mConDB
        End Get
    End Property

    Friend ReadOnly Property ConSys() As ConODBC
        Get
            Return mConSYS
        End Get
    End Property

    Friend Property ErrorBehandelt() As Boolean
        Get
            Return mErrorBehandelt
        End Get
        Set(ByVal value As Boolean)
            mErrorBehandelt = value
        End Set
    End Property

    Friend ReadOnly Property Path() As String
        Get
            Return mPath
        End Get
    End Property

    Friend ReadOnly Property StatusDB() As String
        Get
            Return mStatusDB
        End Get
    End Property

    Friend ReadOnly Property StatusSysDB() As String
        Get
            Return mStatusSysDB
        End Get
    End Property

    Friend ReadOnly Property NationKurzzeichen() As String
        Get
            Return mNationKurzZeichen
        End Get
    End Property

    Friend ReadOnly Property SystemSpracheNummer() As Integer
        Get
            Return mSystemSpracheNummer
        End Get
    End Property

    Friend Property Usersprache() As Integer
        Get
            Return mUsersprache
        End Get
        Set(ByVal value As Integer)
            mUsersprache = value
        End Set
    End Property

    ''' <summary>
    ''' ResiGo.mdf on the local SQL Express, else ResiGo.UDL, else the Access file ResiGo.mdb.
    ''' </summary>
    Private Function MakeConectionDB() As Boolean
        Dim strConDB As String
        Try
            If File.Exists(mPath & "ResiGo.mdf") Then
                strConDB = "Provider=SQLNCLI.1;Integrated Security=SSPI;Persist Security Info=False;User ID=sa;Data Source=.\sqlexpress;AttachDBFilename=" & mPath & "ResiGo.mdf"
            ElseIf File.Exists(mPath & "ResiGo.UDL") Then
                strConDB = "File Name = " & mPath & "ResiGo.UDL"
            Else
                strConDB = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mPath & "ResiGo.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("DBPassword")
            End If
            mConDB = New ConODBC(strConDB)
            mConDB.OpenConnection()
        Catch err As OleDbException
            mStatusDB = err.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' ResiGoSystem.UDL, else the Access file ResiGoSystem.mdb.
    ''' </summary>
    Private Function MakeConectionSys() As Boolean
        Dim strConSys As String
        Try
            If File.Exists(mPath & "ResiGoSystem.UDL") Then
                strConSys = "File Name = " & mPath & "ResiGoSystem.UDL"
            Else
                strConSys = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & mPath & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SystemDBPassword")
            End If
            mConSYS = New ConODBC(strConSys)
            mConSYS.OpenConnection()
        Catch err As OleDbException
            mStatusSysDB = err.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Country and language from the culture name: "de-AT" gives AT and DE (language number 0).
    ''' The user language starts as the system language.
    ''' </summary>
    Private Sub NationSymbole()
        Dim Kultur As String = Application.CurrentCulture.Name
        If Kultur <> "" Then
            mNationKurzZeichen = Kultur.Substring(InStrRev(Kultur, "-"), 2)
            mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(Kultur.Substring(0, InStr(Kultur, "-") - 1))
        End If
        mUsersprache = mSystemSpracheNummer
    End Sub

    ''' <summary>
    ''' Translates the language names; the one of the system language is its display name.
    ''' </summary>
    Friend Sub MakeSystemSpracheDisplay()
        For Each einSprache As clsSprache In mSprachen
            einSprache.NameDisplay = Mu.TransText(einSprache.NameDeutsch)
            If einSprache.Nummer = mSystemSpracheNummer Then
                mSystemSpracheDisplay = einSprache.NameDisplay
            End If
        Next
    End Sub
End Class
