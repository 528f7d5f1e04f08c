' Keeps a list of serial-number and certificate pairs for a signature unit, loaded from an
' encrypted JSON file under the backup path and merged with rows of the TSECertificate table. A
' lookup by serial number checks the in-memory list first. On a miss, it asks the signature unit
' for its certificate by writing a command row into TSESignatur and polling that row until it is
' marked done. Each newly learned certificate is appended, and Save rewrites the whole list to the
' file and syncs it into the database.
Imports Newtonsoft.Json
Imports PBUtilitys.cEncryptDecrypt
Imports System.IO
Imports System.Data.OleDb

Public Class clsExportCertificateList
    ''' <summary>
    ''' Stays Nothing until GetCertificateFromSerialnumber triggers LeseTSEDaten, which fills it
    ''' from the file and then the database.
    ''' </summary>
    Public List As List(Of clsExportCertificateItem)

    ''' <summary>
    ''' File entries win over database rows: a row is only added when no entry with its serial
    ''' number exists yet, so file {A} plus DB {A, B} gives {A, B} with A keeping the file's
    ''' certificate.
    ''' </summary>
    Private Sub LeseTSEDaten()
        Dim strFileDat As String
        Dim strFileName As String = Path.Combine(Cnf.SicherungsPfad, "TSEBla.conf")
        If File.Exists(strFileName) Then
            ' The file holds encrypted text, decrypted with the same key string that Save encrypts
            ' with, so both strings must stay identical.
            strFileDat = StringEntschluesseln(My.Computer.FileSystem.ReadAllText(strFileName), "ENCRYPTION_KEY_PLACEHOLDER")
            List = JsonConvert.DeserializeObject(Of List(Of clsExportCertificateItem))(strFileDat)
        Else
            List = New List(Of clsExportCertificateItem)
        End If

        ' DB prüfen
        Dim tmpList As List(Of clsExportCertificateItem) = LeseTSEDatenDB()
        ' tmpList is Nothing when the table has no rows or reading failed before the first row,
        ' and then the merge is skipped.
        If Not IsNothing(tmpList) Then
            For Each ZertItem As clsExportCertificateItem In tmpList
                If IsNothing(List.Find(Function(x) x.SerialNumber = ZertItem.SerialNumber)) Then
                    List.Add(ZertItem)
                End If
            Next
        End If
    End Sub

    Private Sub Save()
        Dim strFileName As String = Path.Combine(Cnf.SicherungsPfad, "TSEBla.conf")
        ' The whole list is serialized each time, so the file always mirrors the current in-memory
        ' list rather than accumulating changes.
        Dim strJson As String = JsonConvert.SerializeObject(List)
        If File.Exists(strFileName) Then
            File.Delete(strFileName)
        End If

        My.Computer.FileSystem.WriteAllText(strFileName, StringVerschluesseln(strJson, "ENCRYPTION_KEY_PLACEHOLDER"), False)

        Call SaveDB(List)
    End Sub

    Private Function LeseTSEDatenDB() As List(Of clsExportCertificateItem)
        Dim strSql As String = "SELECT ID, serialNumber, Certificate, Version  FROM TSECertificate "
        Dim tmpList As List(Of clsExportCertificateItem)
        Dim myData As OleDb.OleDbDataReader

        ' Side effect only: rows are collected in tmpList, but this guarantees List exists for the
        ' caller's merge.
        If IsNothing(List) Then List = New List(Of clsExportCertificateItem)

        Try
            myData = Con.ReaderRead(strSql)

            Do While myData.Read
                If IsNothing(tmpList) Then tmpList = New List(Of clsExportCertificateItem)
                Dim NewItem As New clsExportCertificateItem
                ' Column indices follow the SELECT order, with index 0 (ID) not read; Version from
                ' column 3 replaces the item's default "1.0".
                NewItem.SerialNumber = Fl.GetString(1, myData)
                NewItem.Certificate = Fl.GetString(2, myData)
                NewItem.Version = Fl.GetString(3, myData)
                tmpList.Add(NewItem)
            Loop

        Catch ex As Exception
            ' The error is swallowed after setting gbl_ErrorBehandelt, so the caller gets whatever
            ' rows were read before the failure, or Nothing.
            gbl_ErrorBehandelt = True
        Finally
            Con.ReaderClos(myData)
        End Try

        Return tmpList
    End Function

    ' Ergänzen Zertifikate und aktualisieren
    Private Sub SaveDB(pCertificateList As List(Of clsExportCertificateItem))
        Dim strSqlProofExist As String = "SELECT COUNT(serialNumber) FROM TSECertificate WHERE serialNumber={$}"
        Dim strSqlInserData As String = "INSERT INTO TSECertificate (serialNumber,Certificate,Version) VALUES ({$},{$},{$})"

        Dim strSqlProofUpdate As String = "SELECT COUNT(serialNumber) FROM TSECertificate WHERE serialNumber={$} AND Certificate not like {$}"
        Dim strSqlUpdateData As String = "UPDATE TSECertificate SET Certificate={$} WHERE serialNumber={$}"

        For Each ZertifikatRecord As clsExportCertificateItem In pCertificateList
            ' A serial number with no row yet is inserted; an existing one goes on to the update
            ' check below.
            If Con.ExecuteSCInt(Fl.ImplantSQL(strSqlProofExist, ZertifikatRecord.SerialNumber)) = 0 Then
                Con.ExecuteNQ(Fl.ImplantSQL(strSqlInserData, ZertifikatRecord.SerialNumber, ZertifikatRecord.Certificate, "2"))
            Else
                ' The stored certificate is only overwritten when this count, for the serial with
                ' Certificate not like the empty pattern, comes back zero.
                If Con.ExecuteSCInt(Fl.ImplantSQL(strSqlProofUpdate, ZertifikatRecord.SerialNumber, "")) = 0 Then
                    Con.ExecuteNQ(Fl.ImplantSQL(strSqlUpdateData, ZertifikatRecord.Certificate, ZertifikatRecord.SerialNumber, "3"))
                End If
            End If
        Next
    End Sub

    Private Sub Add_List(pSerialNumber As String, pCertificate As String, Optional pSave As Boolean = True)
        Dim SerialNumber As String = pSerialNumber
        ' Blank input returns before anything is stored or saved. An already known serial is not
        ' re-added, but still triggers a Save when pSave is True.
        If SerialNumber.Trim = "" Or pCertificate.Trim = "" Then Exit Sub
        If IsNothing(List.Find(Function(x) x.SerialNumber = SerialNumber)) Then
            Dim NewItem As New clsExportCertificateItem
            NewItem.SerialNumber = SerialNumber
            NewItem.Certificate = pCertificate
            List.Add(NewItem)
        End If
        If pSave Then
            Call Save()
        End If
    End Sub

    ''' <summary>
    ''' Returns "" for an empty serial, or when neither memory nor the signature unit yields a
    ''' certificate.
    ''' </summary>
    Friend Function GetCertificateFromSerialnumber(pSerialNumber As String) As String
        Dim strCertificate As String = ""

        If IsNothing(List) Then Call LeseTSEDaten()
        Dim bFound As Boolean = False
        If pSerialNumber <> "" Then

            ' Im Speicher suchen
            If Not IsNothing(List) Then
                If List.Count > 0 Then
                    Dim Item As clsExportCertificateItem = List.Find(Function(x) x.SerialNumber = pSerialNumber)
                    If Not IsNothing(Item) Then
                        strCertificate = Item.Certificate
                        bFound = True
                    End If
                End If
            End If

            If bFound = False Then
                ' nicht im Speicher vorhanden, dann von der Signatureinheit abfragen
                Dim strLiveCertificate As String = TSE_GETLiveCertificate()
                ' Only a non-blank answer is cached and saved, so a failed query is tried again on
                ' the next lookup.
                If strLiveCertificate.Trim <> "" Then
                    Dim NewItem As New clsExportCertificateItem
                    NewItem.SerialNumber = pSerialNumber
                    NewItem.Certificate = strLiveCertificate
                    List.Add(NewItem)
                    Call Save()
                    strCertificate = strLiveCertificate
                End If
            End If
        End If
        Return strCertificate
    End Function

    Friend Function TSE_GETLiveCertificate() As String
        Dim strResponse As String = ""
        Send_ConnectionCommand("CERTIFICATE", strResponse, True, "Information")
        Return strResponse
    End Function

    ''' <summary>
    ''' For SignaturAT and None nothing is sent, True is returned and pResponse is left unchanged.
    ''' For SignaturDE the command is inserted wrapped in asterisks, so "CERTIFICATE" becomes
    ''' "**CERTIFICATE**", and the new row's ID is used to follow it.
    ''' </summary>
    Private Function Send_ConnectionCommand(pCommand As String, Optional ByRef pResponse As String = "", Optional pWait As Boolean = False, Optional pField As String = "Information") As Boolean
        Dim bRes As Boolean = False
        Select Case Fl.TSE_GetSignaturUnitCompany
            Case ClsFuncLib.eSignaturUnit.SignaturAT
                bRes = True

            Case ClsFuncLib.eSignaturUnit.SignaturDE

                Dim strPayload As String = "**" + pCommand.ToUpper + "**"
                Dim strSql As String = Fl.ImplantSQL("INSERT INTO TSESignatur (Signatur) VALUES ({$});", strPayload)
                Dim iID As Integer = ConSig.ExecuteQKey(strSql)
                If pWait Then
                    Dim i As Integer = 0
                    ' Polls up to 2000 times with 0.2 second pauses, roughly 400 seconds, until
                    ' the row is marked Erledigt and its Signatur is non-empty.
                    While i < 2000
                        strSql = Fl.ImplantSQL("SELECT Signatur FROM TSESignatur WHERE ID={#} AND Erledigt={!}", iID, True)
                        Dim strErg As String = ConSig.ExecuteSCString(strSql)
                        If strErg <> "" Then
                            ' "OK", or a reply starting with "**CERTIFICATE**", counts as success,
                            ' and the column named by pField is read into pResponse.
                            If strErg.ToUpper = "OK" Then
                                bRes = True
                                If pField <> "" Then
                                    strSql = Fl.ImplantSQL("SELECT " + pField + " FROM TSESignatur WHERE ID={#} AND Erledigt={!}", iID, True)
                                    pResponse = ConSig.ExecuteSCString(strSql)
                                End If

                            ElseIf strErg.StartsWith("**CERTIFICATE**") Then
                                bRes = True
                                If pField <> "" Then
                                    strSql = Fl.ImplantSQL("SELECT " + pField + " FROM TSESignatur WHERE ID={#} AND Erledigt={!}", iID, True)
                                    pResponse = ConSig.ExecuteSCString(strSql)
                                End If

                            Else
                                ' Any other reply is a failure; a leading "FAIL - " is stripped,
                                ' so "FAIL - busy" leaves "busy" in pResponse.
                                Dim strLead As String = "FAIL - "
                                If strErg.StartsWith(strLead) Then
                                    Dim strError As String = strErg.Remove(0, strLead.Length)
                                    pResponse = strError
                                End If
                                bRes = False
                            End If
                            Return bRes
                        End If
                        Fl.waitSeconds(0.2)
                        i += 1
                    End While

                    ' On timeout the row is marked done here so it is not left pending, and False
                    ' is returned.
                    strSql = Fl.ImplantSQL("UPDATE TSESignatur SET Erledigt={!} WHERE ID={#}", True, iID)
                    ConSig.ExecuteNQ(strSql)
                    bRes = False
                    Return bRes
                Else
                    ' Without pWait the command is only queued and success is assumed.
                    bRes = True
                End If
            Case ClsFuncLib.eSignaturUnit.None
                bRes = True
        End Select
        Return bRes
    End Function

End Class

''' <summary>
''' Version defaults to "1.0" for items built in code, while database reads overwrite it; all three
''' public fields go into the JSON file.
''' </summary>
Public Class clsExportCertificateItem
    Public Version As String = "1.0"
    Public SerialNumber As String
    Public Certificate As String

End Class
