' Holds start-up and cash-desk helpers for the module. StartGlobal launches an external executable
' from the application folder, and InitialisiereDLL moves a native DLL from a "ts\x32" subfolder
' into the working directory when no process named "signatur" is running. Errors are mostly caught
' locally and recorded by setting gbl_ErrorBehandelt rather than rethrown. The rest are
' independent pieces: SHA-1 hex hashing, serial-number generation, a ListView column comparer,
' cash-book and signature enums, and plain data classes for old cash-book rows and license price
' lists.
Imports System.IO

Partial Module modResiStart


#Region "Cashdesk"

    ''' <summary>
    ''' 82.01.009: dim: Done: Vorhanden?
    ''' </summary>
    ''' <remarks></remarks>
    Private dx As Boolean
    ''' <summary>
    ''' Builds a command line for ValsaRex.exe in gbl_AppPfad, passing Cnf.CID, and starts it
    ''' minimized; if the file is missing, it shows a message instead.
    ''' </summary>
    Friend Sub StartGlobal()

        ' dx is set on entry and cleared at the end, so a call made while one is still running
        ' returns at once.
        If dx = True Then Exit Sub
        dx = True

        ' 82.01.009 Frage: Global gestartet?
        Dim C As String = ""
        If File.Exists(gbl_AppPfad & "ValsaRex.exe") Then
            'pValsaRex exe vorhanden !!!!
            If Cnf.Users_ID = " " Then
                C = gbl_AppPfad + "ValsaRex.exe LIZENZ SERVICE CID=" & Cnf.CID
            Else
                C = gbl_AppPfad + "ValsaRex.exe LIZENZ CID=" & Cnf.CID
            End If
            ' Shell returns without waiting for the started program, so dx is cleared right after
            ' launch, not when the program exits.
            Shell(C, AppWinStyle.MinimizedFocus)
        Else
            Mel.Message("ValsaRex interface not found", "Problem")
        End If

        dx = False

    End Sub

    ''' <summary>
    ''' Copies WINGDNG2.TTF from the application folder into C:\Windows\Fonts only when that folder
    ''' exists and the font is not there yet; any failure is swallowed and only flags
    ''' gbl_ErrorBehandelt.
    ''' </summary>
    Private Sub TestSchriftFont()
        Dim SchriftPfad As String

        SchriftPfad = "C:\Windows\Fonts"
        ' Swiss 721 BT Bold Theme
        ' Wingdings 2 Theme
        Try
            If Directory.Exists(SchriftPfad) Then
                If File.Exists(SchriftPfad & "\WINGDNG2.TTF") = False Then
                    If File.Exists(gbl_AppPfad & "WINGDNG2.TTF") Then
                        File.Copy(gbl_AppPfad & "WINGDNG2.TTF", SchriftPfad & "\WINGDNG2.TTF")
                    End If
                End If
            End If
        Catch
            gbl_ErrorBehandelt = True
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Joins the strings directly with no separator, so ReportPfad must end with a backslash:
    ''' "C:\R\" and "Liste" give "C:\R\Liste.LAY".
    ''' </summary>
    Public Function GetListenLayout(ReportPfad As String, Listenname As String) As String

        Return ReportPfad & Listenname & ".LAY"

    End Function

    ''' <summary>
    ''' Maps 1, 2 and 3 to table names; every other ID, including 0 or negatives, yields "None".
    ''' </summary>
    Private Function GetTableNameTSE(pTableID As Integer) As String
        Dim result As String = ""

        Select Case pTableID
            Case 1
                result = "Konten"
            Case 2
                result = "Bills"
            Case 3
                result = "Kassenbuchung"
            Case Else
                result = "None"
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Hashes the ASCII bytes of the string, so non-ASCII characters become "?" before hashing; the
    ''' 20-byte SHA-1 result becomes 40 uppercase hex characters.
    ''' </summary>
    Public Function SHA1StringHash(strString As String) As String
        Dim SHA1Obj As New Security.Cryptography.SHA1CryptoServiceProvider()
        Dim bytesToHash() As Byte
        Dim bytesHashValue() As Byte
        Dim sHashHex As String = ""
        Dim sHex As String = ""

        bytesToHash = System.Text.Encoding.ASCII.GetBytes(strString)
        bytesHashValue = SHA1Obj.ComputeHash(bytesToHash)


        For i As Integer = 0 To bytesHashValue.Length - 1
            sHex = Hex(bytesHashValue(i))
            ' Hex drops leading zeros, so byte 10 gives "A" and is padded to "0A" to keep two
            ' characters per byte.
            If Len(sHex) = 1 Then
                sHex = "0" & sHex
            End If
            sHashHex &= sHex
        Next

        Return sHashHex
    End Function

    Friend Sub InitialisiereDLL()

        Dim DLLOriginalName As String = "se-api-c.dll"
        Dim DLLOriginalPfad As String = "se-api-c.dll"

        Dim TPath As String = "ts"
        Dim X86Path As String = "x32"
        Dim DLLOrdner As String = Path.Combine(TPath, X86Path)
        If Directory.Exists(DLLOrdner) Then
            'TS entpackt
        End If
        ' Relative paths resolve against the current working directory, giving
        ' "ts\x32\se-api-c.dll" as the source and "se-api-c.dll" as the target.
        DLLOriginalPfad = Path.Combine(DLLOrdner, DLLOriginalPfad)

        Try
            'kann nur bei Update nach erfolgreichem Update durchgeführt werden
            If AppPrevInstance("signatur") = False Then
                If File.Exists(DLLOriginalPfad) Then
                    ' File.Move throws if the target exists, so the old DLL is deleted first.
                    If File.Exists(DLLOriginalName) Then File.Delete(DLLOriginalName)
                    File.Move(DLLOriginalPfad, DLLOriginalName)
                End If
            End If
        Catch Ex As Exception
            Mel.Message(Ex.Message)
            gbl_ErrorBehandelt = True
        End Try


    End Sub

    ''' <summary>
    ''' Expects a process name without ".exe"; any exception while querying processes is treated as
    ''' not running.
    ''' </summary>
    Private Function AppPrevInstance(pExename As String) As Boolean
        Try
            If Process.GetProcessesByName(pExename).Length > 0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps the first three groups of a new GUID, for example "PB-1a2b3c4d-5e6f-7a8b", 21
    ''' characters in all.
    ''' </summary>
    Private Function GenerateRandomSerialNumber() As String


        Dim newGuid As Guid = Guid.NewGuid()
        Dim strArray() As String = newGuid.ToString.Split("-")
        Return "PB-" & strArray(0) & "-" & strArray(1) & "-" & strArray(2)

    End Function

    ''' <summary>
    ''' Orders ListViewItems by the text of subitem SortC, swapping the operands for descending
    ''' order.
    ''' </summary>
    Friend Class CompareColumn : Implements IComparer
        Private SortO As SortOrder
        Private SortC As Integer

        Friend Sub New(s_order As SortOrder, s_column As Integer)
            SortO = s_order
            SortC = s_column
        End Sub

        Friend Function Compare(x As Object, y As Object) As Integer _
            Implements IComparer.Compare

            ' A cast or index failure sets gbl_ErrorBehandelt and falls through to the default
            ' return of 0, so such items compare as equal.
            Try
                Dim c1 As String = DirectCast(x, ListViewItem).SubItems(SortC).Text
                Dim c2 As String = DirectCast(y, ListViewItem).SubItems(SortC).Text

                If SortO = SortOrder.Ascending Then
                    Return String.Compare(c1, c2)
                Else
                    Return String.Compare(c2, c1)
                End If
            Catch : gbl_ErrorBehandelt = True
            End Try

        End Function
    End Class

    ''' <summary>
    ''' Each member ending in Back equals its base member plus 10, for example Wechselgeld 2 and
    ''' WechselgeldBack 12.
    ''' </summary>
    Friend Enum eKassenbuchArten
        ManuellerKassenBuchEintrag = 0
        Anfangsbestand = 1
        AnfangsbestandBack = 11
        Wechselgeld = 2
        WechselgeldBack = 12
        TipAn = 3
        TipANBack = 13
        Abschoepfen = 4
        AbschoepfenBack = 14
        DepotEinzahlung = 5
        DepotEinzahlungBack = 15
        Auszahlung = 6
        AuszahlungBack = 16
        GutscheinAusgestellt = 7
        AbschlagsZeile = 8
        Unbekannt = 99
    End Enum
    Friend Enum eSignaturProtokollDB
        SignaturAT
        SignaturDE
    End Enum

    Public Enum eTabelle
        ProcessUndBuchungen
        BillsUndBillItems

    End Enum

    Public Enum eStatus
        KeinFehler
        TempAusfall
        PerAusfall
    End Enum

    Public Enum eSignaturFehler
        None
        Allgemein
        DEPFehler

    End Enum


End Module

''' <summary>
''' Field bag for one cash-book row; Datum starts at modResiStart.MinDatum, and RechnungsNrInt is a
''' string despite its name.
''' </summary>
Friend Class OldKassenbuch
    Friend CID As String = ""
    Friend Abschluss As Boolean = False
    Friend Datum As Date = modResiStart.MinDatum
    Friend Betrag As Decimal = 0D
    Friend Einnahme As Boolean = False
    Friend BuchText As String = ""
    Friend BelegNr As String = ""
    Friend RechnungsNr As String = ""
    Friend RechnungsNrInt As String = ""
    Friend Konto As Integer = 0
    Friend Steuer As Single = 0.0F
End Class

''' <summary>
''' One price list holds per-room-count entries, each with Basic, Profi and ProfiPlus prices, plus a
''' single set of module prices.
''' </summary>
Public Class clsLicensePriceList
    Public LicenseRoomPrices As New List(Of clsLicenseRoomPrices)

    Public ModulPrices As New clsLicenseModulPrices
End Class
Public Class clsLicenseRoomPrices
    Public NumberOfRooms As Integer = 0
    Public VersionPrices As New clsLicenseVersionPrices
End Class
Public Class clsLicenseVersionPrices
    Public Basic As Decimal = 0D
    Public Profi As Decimal = 0D
    Public ProfiPlus As Decimal = 0D
End Class
Public Class clsLicenseModulPrices
    Public TSE As Decimal = 0D
End Class
