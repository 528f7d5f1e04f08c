Imports System.IO
Imports System.Reflection

''' <summary>
''' What the tests stand on: a data folder with ResiGo.mdb, ResiGoSystem.mdb and ResiGoSignatur.mdb
''' made by the Jet stand-in from the main program's schema scripts, opened and set up as
''' ModStart.Main does, with one company (CID 01), a hotel guest checked in to room 101
''' (extension 201), an empty room 102 (extension 202) and the articles BAR, REST and TEL.
''' </summary>
Friend Module Stand

    Friend ReadOnly Repo As String = FindeRepo()
    Friend ReadOnly Arbeitsdatum As New Date(2024, 5, 17)
    Friend Const GastID As Integer = 1

    Private Function FindeRepo() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(d.FullName, "ResiGo.sln"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    ''' <summary>A new data folder as AppPfad, the three connections and the shared objects of Main.</summary>
    Friend Sub StarteProgramm(Optional ByVal SignaturUnit As Integer = 0)
        AppPfad = Path.Combine(Path.GetTempPath(), "DalmeLin." & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(AppPfad)
        gbl_LokalerExeStartPfad = AppPfad
        For Each Skript As String In {"ResiGo.sql", "ResiGoSystem.sql", "ResiGoSignatur.sql"}
            File.Copy(Path.Combine(Repo, "019_ResiGo", "src", Skript), AppPfad & Skript)
        Next
        For Each Verbinde As String In {"MakeConectionSys", "MakeConectionDB", "MakeConectionSignatur"}
            GetType(ModStart).GetMethod(Verbinde, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Next
        Schreibe("INSERT INTO Companys (Companys_ID, CID, Name1, Arbeitsdatum, SignaturUnit) VALUES (?, ?, ?, ?, ?)", "01", "01", "Hotel am See", Arbeitsdatum, SignaturUnit)
        Schreibe("INSERT INTO Hauptgruppen (Hauptgruppen_ID, Bereich, Bezeichnung, CID) VALUES (?, ?, ?, ?)", "01GAS", 1, "Gastronomie", "01")
        Schreibe("INSERT INTO Hauptgruppen (Hauptgruppen_ID, Bereich, Bezeichnung, CID) VALUES (?, ?, ?, ?)", "01TEL", 2, "Telefon", "01")
        Schreibe("INSERT INTO Artikel (Artikel_ID, Bezeichnung, CID, HauptGruppen_ID, MwStKey, BasisPreis) VALUES (?, ?, ?, ?, ?, ?)", "01BAR", "Bar", "01", "01GAS", 1, 0D)
        Schreibe("INSERT INTO Artikel (Artikel_ID, Bezeichnung, CID, HauptGruppen_ID, MwStKey, BasisPreis) VALUES (?, ?, ?, ?, ?, ?)", "01REST", "Restaurant", "01", "01GAS", 2, 0D)
        Schreibe("INSERT INTO Artikel (Artikel_ID, Bezeichnung, CID, HauptGruppen_ID, MwStKey, BasisPreis) VALUES (?, ?, ?, ?, ?, ?)", "01TEL", "Telefoneinheit", "01", "01TEL", 1, 0.25D)
        Schreibe("INSERT INTO Rooms (Rooms_ID, CID, Roomname, Telefon1) VALUES (?, ?, ?, ?)", "01101", "01", "101", "201")
        Schreibe("INSERT INTO Rooms (Rooms_ID, CID, Roomname, Telefon1) VALUES (?, ?, ?, ?)", "01102", "01", "102", "202")
        Schreibe("INSERT INTO Guests (CID, Anrede, Vorname, Name1, Ort, Rooms_ID, ReservNr, CheckIN) VALUES (?, ?, ?, ?, ?, ?, ?, ?)", "01", "Herr", "Max", "Mustermann", "Berlin", "01101", "R1", True)
        Schreibe("INSERT INTO Base (CID, Datum, GastID, Rooms_ID, CheckINStatus) VALUES (?, ?, ?, ?, ?)", "01", Arbeitsdatum, GastID, "01101", True)

        Cnf = New ClsConfiguration("01")
        Mu = New clsMultiling
        Mel = New CMessage
        Fl = New ClsFuncLib()
        mIniDateinameKasse = AppPfad & "SyreRioPOS.ini"
        mIniDateiNameTelefon = AppPfad & "SyreRioTEL.ini"
    End Sub

    Friend Sub BeendeProgramm()
        ConSys.CloseConection()
        ConDB.CloseConection()
        ConSig.CloseConection()
        Directory.Delete(AppPfad, True)
    End Sub

    ''' <summary>
    ''' One statement on the hotel database through the program's own ClsConection, its values
    ''' bound to the "?" placeholders in order.
    ''' </summary>
    Friend Sub Schreibe(ByVal Sql As String, ByVal ParamArray Werte As Object())
        ConDB.ExecuteNQ(Sql, Werte)
    End Sub

    ''' <summary>The rows of a query on the hotel database, read back as the program reads them.</summary>
    Friend Function Lies(ByVal Sql As String, ByVal ParamArray Werte As Object()) As DataTable
        Return ConDB.TableRead("t", Sql, Werte)
    End Function

    ''' <summary>A file of the data folder in the code page of Windows, as tills and call loggers write it.</summary>
    Friend Function SchreibeDatei(ByVal Name As String, ByVal ParamArray Zeilen As String()) As String
        File.WriteAllText(AppPfad & Name, String.Join(vbCrLf, Zeilen) & vbCrLf, Text.Encoding.GetEncoding(1252))
        Return AppPfad & Name
    End Function

End Module
