' Keeps one guest account row of the Konten table in memory, together with its bookings and its
' signature record from KontenSignatur. ClsKonto loads the account by its number, splits the
' stored bill number and builds an address line. It writes itself back through SaveKonto, which
' either updates an existing row after recomputing the balance from the bookings or inserts a new
' one. Before an insert, SignaturKontoHandlingDE may have to obtain a transaction from
' clsTSE_SignaturDE, and the resulting values live in the shared ClsKontoSignatur instance that
' SaveKonto then stores under the new account number.
Option Explicit On
Imports DalmeLin.ClsFuncLib
''' <summary>
''' Address fields such as Anrede, Name1 and Ort come from ClsAdresse; this class adds the account
''' number, bill data, balance and tax fields, and maps all of them to one row of Konten.
''' </summary>
Friend Class ClsKonto
    Inherits ClsAdresse
    ''' <summary>
    ''' Stays Nothing when the account is built with a number of 0 or less; the parameterless
    ''' constructor sets an empty collection, and LoadKonto sets one filled for the loaded number.
    ''' </summary>
    Friend Buchungen As ClsBuchungen
    ''' <summary>
    ''' Used only by LoadKonto, and closed there before the signature and bookings are loaded.
    ''' </summary>
    Private Rdr As OleDb.OleDbDataReader

#Region "Field Deklaration"
    Private mKontoNr As Integer = 0
    Private mGastID As Integer = 0
    ''' <summary>
    ''' Taken from Cnf.CID when the object is created and written into every UPDATE and INSERT;
    ''' nothing in this class reads it back from the row or changes it.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mBillNr As String = ""
    ''' <summary>
    ''' Holds the two leading characters split off the stored bill number; SaveKonto puts them back
    ''' in front of mBillNr, and setting BillNr clears them.
    ''' </summary>
    Private mBillNrPrefix As String = ""
    ''' <summary>
    ''' MinDatum stands for no bill date; LoadKonto resets to it when the stored bill number is too
    ''' short.
    ''' </summary>
    Private mBillDate As Date = MinDatum
    ''' <summary>
    ''' Replaced on each update save by the sum of the account's bookings not marked Storno, and set
    ''' to 0 for a new row.
    ''' </summary>
    Private mSaldo As Decimal = 0
    Private mKontenTyp As KontoTypen
    ''' <summary>
    ''' Decides whether SaveKonto may reuse this row, because the lookup for an existing account of
    ''' the guest matches only rows with Berechnet False.
    ''' </summary>
    Private mBerechnet As Boolean = False
    Private mAdresszeile As String = ""
    Private mBillType As Integer = 0
    Private mSteuerNr As String = ""
    Private mUmsatzSteuerID As String = ""
    Private mGutschriftNr As String = ""
    Private mIsGutschrift As Boolean = False
    Private mKontoSignatur As New ClsKontoSignatur

#End Region

    ''' <summary>
    ''' All fields keep their defaults and KontoNr stays 0, so a later SaveKonto either inserts a
    ''' row or finds one by GastID.
    ''' </summary>
    Friend Sub New()
        Buchungen = New ClsBuchungen() 'Leeres Objekt für Anzeigen! 
    End Sub
    ''' <summary>
    ''' A number of 0 or less skips the load, leaving Buchungen as Nothing and KontoSignatur as an
    ''' empty instance.
    ''' </summary>
    Friend Sub New(ByVal KontoNr As Integer)
        If KontoNr > 0 Then
            mKontoNr = KontoNr
            LoadKonto()
        End If
    End Sub

    ''' <summary>
    ''' Reads the row for mKontoNr into this object, then the open signature record and the
    ''' bookings. If no row matches, the fields keep their defaults, but mKontoNr stays the
    ''' requested number, and the signature and bookings are still queried for it.
    ''' </summary>
    Private Sub LoadKonto()
        Dim sFelder As String = "GastID,KontoID,Saldo,BillNr,BillDate," &
                "Anrede,Titel,Vorname,Name1,Name2,Nation,Plz,Ort,StrasseNr,Land,KontenTyp,Berechnet,NationKurz,LandKurz" &
                ",BillType,SteuerNr,UmsatzsteuerID,GutschriftNr,IsGutschrift "
        ' The number is an Integer, so concatenating it into the statement gives only digits.
        Dim Sql As String = "Select " & sFelder & " From Konten WHERE KontoID = " & mKontoNr.ToString & ";"
        Dim Dz As String

        Rdr = ConDB.ReaderRead(Sql)
        ' Only the first matching row is read.
        If Rdr.Read Then
            With Fl
                ' Column indexes follow the order of sFelder, so a field added there must be read
                ' here at the same position.
                mGastID = GetInt(0, Rdr)
                mKontoNr = GetInt(1, Rdr)
                mSaldo = GetDec(2, Rdr)
                Dz = GetString(3, Rdr)
                ' The stored bill number carries two leading characters that are kept aside here and
                ' put back on save. A stored value of 6 characters gives the last 4. A value of 2
                ' characters or fewer counts as no bill, and the date falls back to MinDatum.
                If Dz.Trim.Length > 2 Then
                    mBillNrPrefix = Dz.Substring(0, 2)
                    mBillNr = Dz.Substring(2)
                    mBillDate = GetDate(4, Rdr)
                Else
                    mBillNr = ""
                    mBillDate = MinDatum
                End If
                Anrede = GetString(5, Rdr)
                Titel = GetString(6, Rdr)
                Vorname = GetString(7, Rdr)
                Name1 = GetString(8, Rdr)
                Name2 = GetString(9, Rdr)
                Nation = GetString(10, Rdr)
                PLZ = GetString(11, Rdr)
                Ort = GetString(12, Rdr)
                Strasse = GetString(13, Rdr)
                Land = GetString(14, Rdr)
                ' Stored as an integer column and converted to the KontoTypen enum on assignment.
                mKontenTyp = GetInt(15, Rdr)
                mBerechnet = GetBool(16, Rdr)
                NationKurz = GetString(17, Rdr)
                LandKurz = GetString(18, Rdr)
                mBillType = GetInt(19, Rdr)
                mSteuerNr = GetString(20, Rdr)
                mUmsatzSteuerID = GetString(21, Rdr)
                mGutschriftNr = GetString(22, Rdr)
                mIsGutschrift = GetBool(23, Rdr)
            End With
        End If
        ' Closed before LoadTSEInformation opens its own reader.
        ConDB.ReaderClos(Rdr)
        ' Loads into the instance created with the field, so an account without an open signature
        ' row keeps TSETransactionID empty, which SignaturKontoHandlingDE treats as not yet
        ' signed.
        mKontoSignatur.LoadTSEInformation(KontoNr)
        Buchungen = New ClsBuchungen(mKontoNr)
    End Sub

    ''' <summary>
    ''' Writes the account and returns its number, or 0 when saving fails or no signature could be
    ''' obtained for a new row. With NeuErzingen False and no number set, an unbilled account of the
    ''' same guest is reused: for guest 17 with such an account 42, SaveKonto() updates 42 and
    ''' returns 42, while SaveKonto(True) inserts a new row.
    ''' </summary>
    Friend Function SaveKonto(Optional ByVal NeuErzingen As Boolean = False) As Integer

        Dim Sql As String
        Dim BillNummer As String

        Try
            ' A missing guest is raised as an exception so that the Catch below shows message 129,
            ' logs the account and returns 0.
            If mGastID < 1 Then
                Throw New Exception("Konto Speichern ohne GastID!")
            End If
            'jetzt bei der Kontoerzeugung und beim Speichern. 
            BillNummer = If(mBillNr = "", "", mBillNrPrefix & mBillNr)
            If NeuErzingen = False And mKontoNr = 0 Then
                If mKontoNr > 0 Then
                    mKontoNr = ConDB.ExecuteSCInt("SELECT KontoID FROM Konten WHERE KontoID=" & mKontoNr.ToString & ";")
                ElseIf mGastID > 0 And mKontoNr = 0 Then 'Zusätzlich wird geprüft, ob es ein Rechnungskonto gibt
                    ' Only an account with Berechnet False counts; if the lookup yields no
                    ' positive number, the insert branch below runs.
                    Sql = ConDB.ImplantSQL("SELECT KontoID FROM Konten WHERE GastID={#} AND Berechnet={!};", mGastID, False)
                    mKontoNr = ConDB.ExecuteSCInt(Sql)
                End If
            End If

            ' Reached for a loaded account as well as for one found by the lookup above.
            If mKontoNr > 0 Then
                'Saldo aktualisiesieren 
                Sql = "SELECT Sum(Gpreis) AS Saldo FROM Buchungen WHERE KontenID ={#} AND Storno ={!};"
                Sql = ConDB.ImplantSQL(Sql, mKontoNr, False)
                ' Reset first so the old balance is not kept when the query returns no row.
                mSaldo = 0
                Dim myReader As OleDb.OleDbDataReader
                myReader = ConDB.ReaderRead(Sql)
                If myReader.Read Then
                    mSaldo = GetDec(0, myReader)
                End If
                ConDB.ReaderClos(myReader)

                Sql = "UPDATE Konten SET GastID={#},CID={$},BillNr={$},BillDate={@}, Saldo={€}, " &
                    "NationKurz={$}, LandKurz={$}, Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, StrasseNr={$}, Nation={$}, Plz={$}, Ort={$}" &
                    ",Land={$}, KontenTyp={#},Berechnet={!},BillType={#},SteuerNr={$},UmsatzSteuerID={$},GutschriftNr={$},IsGutschrift={!} WHERE KontoID={#};"

                ' Arguments fill the placeholders in order, so their sequence must match the
                ' column list, with mKontoNr last for the WHERE clause.
                Sql = ConDB.ImplantSQL(Sql, mGastID, mCID, BillNummer, mBillDate, mSaldo,
                            NationKurz, LandKurz, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort,
                            Land, CInt(mKontenTyp), mBerechnet, mBillType, mSteuerNr, mUmsatzSteuerID, mGutschriftNr, mIsGutschrift, mKontoNr)
                ConDB.ExecuteNQ(Sql)
                SaveKonto = mKontoNr 'Konto Nr wird zurückgegeben!
            Else
                ' A new account is only inserted once the signature step succeeds; otherwise
                ' nothing is written and 0 is returned.
                If SignaturKontoHandlingDE() = False Then
                    Return 0
                End If

                mSaldo = 0
                Sql = "INSERT INTO Konten (GastID, CID, BillNr, BillDate, Saldo, NationKurz, LandKurz, Anrede, Titel, Vorname, Name1, Name2, StrasseNr, Nation, Plz, Ort, Land, KontenTyp, berechnet,BillType,SteuerNr,UmsatzSteuerID,GutschriftNr,IsGutschrift ) " &
                        "VALUES({#},{$},{$},{@},{€},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{#},{!},{#},{$},{$},{$},{!});"
                Sql = ConDB.ImplantSQL(Sql, mGastID, mCID, BillNummer, mBillDate, mSaldo, NationKurz, LandKurz, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Land,
                                      CInt(mKontenTyp), mBerechnet, mBillType, mSteuerNr, mUmsatzSteuerID, mGutschriftNr, mIsGutschrift)
                ' The value returned for the inserted row becomes this object's account number.
                mKontoNr = ConDB.ExecuteQKey(Sql)
                ' The signature row needs the new KontoID, so it is inserted only after the
                ' account row exists.
                If Fl.TSE_GetSignaturUnitCompany = eSignaturUnit.SignaturDE Then
                    mKontoSignatur.SaveKontoSignatur(mKontoNr, False)
                    ' A fresh account is loaded after the signature row is stored, so the object
                    ' handed to CheckSendTSEData carries the saved row, its signature record and
                    ' its bookings.
                    Dim kto As New ClsKonto(mKontoNr)
                    Dim tSig As New clsTSE_SignaturDE(kto)
                    tSig.CheckSendTSEData(kto)
                End If

                SaveKonto = mKontoNr 'Konto Nr wird neu zurückgegeben!
            End If
        Catch ex As Exception
            ' Every exception raised in the Try, including a missing GastID, ends here and returns
            ' 0, so callers treat 0 as not saved.
            gbl_ErrorBehandelt = True
            Mel.Message(129)
            Fl.SchreibProblemLog("Konto kann nicht gespeichert werden. Konto: " & mKontoNr.ToString & " GastID: " & mGastID.ToString)
            SaveKonto = 0
        End Try
    End Function
    ''' <summary>
    ''' Returns True without any action when the company signature unit is not SignaturDE, and also
    ''' when this account already holds a transaction ID. Otherwise it starts a transaction through
    ''' WriteTSE and copies its results into KontoSignatur, which SaveKonto later stores. An
    ''' exception before that copy completes leaves the result False.
    ''' </summary>
    Friend Function SignaturKontoHandlingDE() As Boolean
        Dim blnReturn As Boolean = False
        If Fl.TSE_GetSignaturUnitCompany = eSignaturUnit.SignaturDE Then
            Try
                Dim tSig As New clsTSE_SignaturDE(Me)
                Dim eTable As eTabelle = eTabelle.ProcessUndBuchungen 'nur umgesetzt
                If Not IsNothing(tSig) Then
                    Cursor.Current = Cursors.WaitCursor
                    ' An existing transaction ID means the account was already signed, so a second
                    ' call does not start another transaction.
                    If mKontoSignatur.TSETransactionID = "" Then
                        If tSig.WriteTSE(eTable, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.StartWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung,
                                     clsTSE_SignaturDE.eTseDBType.Process, False, False) Then
                            mKontoSignatur.TSETransactionID = tSig.TSEID
                            mKontoSignatur.TSETransactionCounter = tSig.TSECounter
                            mKontoSignatur.TSECaption = tSig.TSECaption
                            mKontoSignatur.TSEStatus = tSig.TSEStatus
                            mKontoSignatur.TSESerialNumber = tSig.TSEUnitSerialNumber
                            ' The first begin time is kept; it is only filled when still empty.
                            If mKontoSignatur.TSEBEGIN = "" Then mKontoSignatur.TSEBEGIN = tSig.TSEBegin
                            mKontoSignatur.TSEFINISH = tSig.TSEFinish
                            mKontoSignatur.TSESIGNATUR = tSig.TSESigantur
                            mKontoSignatur.TSEDateFormat = tSig.TSEDateFormat
                            mKontoSignatur.TSESigAlgorithm = tSig.TSEAlgorithm
                            mKontoSignatur.TSEPublicKey = tSig.TSEPublicKey
                            blnReturn = True
                        Else 'TSW fehler wird hier alles abgebrochen
                            blnReturn = False
                            If Not IsNothing(tSig) Then
                                ' The signature object's caption is shown to the user only when it
                                ' carries text.
                                If Not tSig.TSECaption = "" Then
                                    Mel.Message(tSig.TSECaption)
                                End If
                            End If
                        End If
                    Else ' bereits signiert 
                        blnReturn = True
                    End If
                    Cursor.Current = Cursors.Default
                End If
            Catch ex As Exception

            End Try
        Else
            blnReturn = True 'guten Gewissens, weil andere Returnparameter auch funktionieren!
        End If

        Return blnReturn
    End Function

#Region "Adressaufbereitung"

    ''' <summary>
    ''' Builds the one-line address from the non-empty parts, each trimmed and followed by a space,
    ''' so the result ends with a space. A street typed over two lines, "Weg 1" then CR LF then
    ''' "Hof", becomes "Weg 1 Hof".
    ''' </summary>
    Private Sub MachAdresszeile()
        Dim myStringBuilder As New System.Text.StringBuilder(100)
        Dim NewStrasse As String
        With Me
            If Not IsLeerStr(.Anrede) Then myStringBuilder.Append(Anrede.Trim & " ")
            If Not IsLeerStr(.Titel) Then myStringBuilder.Append(Titel.Trim & " ")
            If Not IsLeerStr(.Vorname) Then myStringBuilder.Append(Vorname.Trim & " ")
            If Not IsLeerStr(.Name1) Then myStringBuilder.Append(Name1.Trim & " ")
            If Not IsLeerStr(.Name2) Then myStringBuilder.Append(Name2.Trim & " ")
            If Not IsLeerStr(.Strasse) Then
                NewStrasse = .Strasse.Replace(Chr(13), " ")
                NewStrasse = NewStrasse.Replace(vbLf, "")
                myStringBuilder.Append(NewStrasse.Trim & " ")
            End If
            If Not IsLeerStr(.PLZ) Then myStringBuilder.Append(.PLZ.Trim & " ")
            If Not IsLeerStr(.Ort) Then myStringBuilder.Append(.Ort.Trim & " ")
        End With
        mAdresszeile = myStringBuilder.ToString
        myStringBuilder = Nothing
    End Sub

    ''' <summary>
    ''' Yields only the account number, e.g. "42"; an unsaved account gives "0".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mKontoNr.ToString
    End Function

    Friend Property KontoSignatur As ClsKontoSignatur
        Get
            Return mKontoSignatur
        End Get
        Set(value As ClsKontoSignatur)
            mKontoSignatur = value
        End Set
    End Property
    Friend Property IsGutschrift As Boolean
        Get
            Return mIsGutschrift
        End Get
        Set(value As Boolean)
            mIsGutschrift = value
        End Set
    End Property

    Friend Property GutschriftNr As String
        Get
            Return mGutschriftNr
        End Get
        Set(value As String)
            mGutschriftNr = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the value with the bound 20 through TeststringLen before storing it, as
    ''' UmsatzsteuerID does, while GutschriftNr and BillNr are stored as given.
    ''' </summary>
    Friend Property SteuerNr As String
        Get
            Return mSteuerNr
        End Get
        Set(value As String)
            mSteuerNr = Fl.TeststringLen(value, 20)
        End Set
    End Property
    Friend Property UmsatzsteuerID As String
        Get
            Return mUmsatzSteuerID
        End Get
        Set(value As String)
            mUmsatzSteuerID = Fl.TeststringLen(value, 20)
        End Set
    End Property
    ''' <summary>
    ''' Rebuilt from the current address fields on every read, so changes to them show without extra
    ''' calls.
    ''' </summary>
    Friend ReadOnly Property Adresszeile As String
        Get
            Call MachAdresszeile()
            Return mAdresszeile
        End Get
    End Property
    Friend Property Berechnet As Boolean
        Get
            Return mBerechnet
        End Get
        Set(ByVal Value As Boolean)
            mBerechnet = Value
        End Set
    End Property
    Friend Property BillType As Integer
        Get
            Return mBillType
        End Get
        Set(ByVal Value As Integer)
            mBillType = Value
        End Set
    End Property
    'Eigenschaften dieses Gastes 
    Friend Property KontenTyp() As KontoTypen
        Get
            Return mKontenTyp
        End Get
        Set(ByVal Value As Kontotypen)
            mKontenTyp = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the number loads nothing; SaveKonto updates the row with this number, or looks up or
    ''' inserts a row when it is 0.
    ''' </summary>
    Friend Property KontoNr() As Integer
        Get
            Return mKontoNr
        End Get
        Set(ByVal Value As Integer)
            mKontoNr = Value
        End Set
    End Property
    Friend Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property
    ''' <summary>
    ''' Also clears the prefix kept from loading, so the assigned value is saved as the whole bill
    ''' number.
    ''' </summary>
    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = Value
            mBillNrPrefix = ""
        End Set
    End Property
    Friend Property BillDate() As Date
        Get
            Return mBillDate
        End Get
        Set(ByVal Value As Date)
            mBillDate = Value
        End Set
    End Property
    ''' <summary>
    ''' A value set here is overwritten by the recomputed sum when SaveKonto updates an existing
    ''' row.
    ''' </summary>
    Friend Property Saldo() As Decimal
        Get
            Return mSaldo
        End Get
        Set(ByVal Value As Decimal)
            mSaldo = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when the in-memory bookings are not empty and the database holds at least one
    ''' booking of this account dated 30 seconds or more in the past. With a booking at 12:00:00, a
    ''' check at 12:00:20 uses the cut-off 11:59:50 and gives False, while a check at 12:00:45 uses
    ''' 12:00:15 and gives True.
    ''' </summary>
    Friend Function CheckTSE_ArticleSend() As Boolean
        Dim blnReturn As Boolean = False
        Dim ArticleSecondsOld As Integer = -30
        Dim DateofBook As Date
        Dim Count As Integer
        Dim SqlStr As String

        If Not IsNothing(Buchungen) Then
            If Buchungen.Count > 0 Then
                DateofBook = Date.Now.AddSeconds(ArticleSecondsOld)
                SqlStr = "SELECT COUNT(BuchID) FROM Buchungen WHERE KontenID={#} AND Buchdatum <={§}"
                SqlStr = ConDB.ImplantSQL(SqlStr, KontoNr, DateofBook)
                Count = ConDB.ExecuteSCInt(SqlStr)
                If Count > 0 Then blnReturn = True
            End If
        End If

        Return blnReturn
    End Function

#End Region

End Class '**********************

''' <summary>
''' Holds the signature values of one account in KontenSignatur, both those of the running
''' transaction and the Final ones. SignaturKontoHandlingDE fills the running values,
''' SaveKontoSignatur stores them under an account number, and LoadTSEInformation reads them back.
''' </summary>
Friend Class ClsKontoSignatur

    Private m_ID As Integer
    Private mTSETransactionID As String
    Private mTSETransactionCounter As Integer
    Private mTSECaption As String
    Private mTSEStatus As Integer
    Private mTSESerialNumber As String
    Private mTSEBegin As String
    Private mTSEFinish As String
    Private mTSESignatur As String
    Private mTSEPublicKey As String
    Private mTSESigAlgorithm As String
    Private mTSEDateFormat As String
    Private mTSEFinalBEGIN As String
    Private mTSEFinalEND As String
    Private mTSEFinalTRANSID As String
    Private mTSEFinalSignaturCounter As Integer
    Private mTSEFinalCaption As String
    Private mTSEFinalSignatur As String

    ''' <summary>
    ''' Only ID and the running-transaction fields up to the signature are set here; the remaining
    ''' strings stay Nothing until loaded or assigned.
    ''' </summary>
    Public Sub New()
        m_ID = 0
        mTSETransactionID = ""
        mTSETransactionCounter = 0
        mTSECaption = ""
        mTSEStatus = 0
        mTSESerialNumber = ""
        mTSEBegin = ""
        mTSEFinish = ""
        mTSESignatur = ""
    End Sub
    Public Property ID As Integer
        Get
            Return m_ID
        End Get
        Set(value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property TSEStatus As Integer
        Get
            Return mTSEStatus
        End Get
        Set(value As Integer)
            mTSEStatus = value
        End Set
    End Property
    Public Property TSECaption As String
        Get
            Return mTSECaption
        End Get
        Set(value As String)
            mTSECaption = value
        End Set
    End Property
    Public Property TSETransactionID As String
        Get
            Return mTSETransactionID
        End Get
        Set(value As String)
            mTSETransactionID = value
        End Set
    End Property
    Public Property TSETransactionCounter As Integer
        Get
            Return mTSETransactionCounter
        End Get
        Set(value As Integer)
            mTSETransactionCounter = value
        End Set
    End Property
    ''' <summary>
    ''' Shares its field with TSESerialNumber, so either name reads and sets the same value.
    ''' </summary>
    Public Property SerialNumber As String
        Get
            Return mTSESerialNumber
        End Get
        Set(value As String)
            mTSESerialNumber = value
        End Set
    End Property
    Public Property TSEPublicKey As String
        Get
            Return mTSEPublicKey
        End Get
        Set(value As String)
            mTSEPublicKey = value
        End Set
    End Property
    Public Property TSESigAlgorithm As String
        Get
            Return mTSESigAlgorithm
        End Get
        Set(value As String)
            mTSESigAlgorithm = value
        End Set
    End Property
    Public Property TSEDateFormat As String
        Get
            Return mTSEDateFormat
        End Get
        Set(value As String)
            mTSEDateFormat = value
        End Set
    End Property
    Public Property TSEBEGIN As String
        Get
            Return mTSEBegin
        End Get
        Set(value As String)
            mTSEBegin = value
        End Set
    End Property
    Public Property TSEFINISH As String
        Get
            Return mTSEFinish
        End Get
        Set(value As String)
            mTSEFinish = value
        End Set
    End Property
    Public Property TSESIGNATUR As String
        Get
            Return mTSESignatur
        End Get
        Set(value As String)
            mTSESignatur = value
        End Set
    End Property
    Public Property TSESerialNumber As String
        Get
            Return mTSESerialNumber
        End Get
        Set(value As String)
            mTSESerialNumber = value
        End Set
    End Property
    Public Property TSEFinalBEGIN As String
        Get
            Return mTSEFinalBEGIN
        End Get
        Set(value As String)
            mTSEFinalBEGIN = value
        End Set
    End Property
    Public Property TSEFinalEND As String
        Get
            Return mTSEFinalEND
        End Get
        Set(value As String)
            mTSEFinalEND = value
        End Set
    End Property
    Public Property TSEFinalTRANSID As String
        Get
            Return mTSEFinalTRANSID
        End Get
        Set(value As String)
            mTSEFinalTRANSID = value
        End Set
    End Property
    Public Property TSEFinalSignaturCounter As Integer
        Get
            Return mTSEFinalSignaturCounter
        End Get
        Set(value As Integer)
            mTSEFinalSignaturCounter = value
        End Set
    End Property
    Public Property TSEFinalCaption As String
        Get
            Return mTSEFinalCaption
        End Get
        Set(value As String)
            mTSEFinalCaption = value
        End Set
    End Property
    Public Property TSEFinalSignatur As String
        Get
            Return mTSEFinalSignatur
        End Get
        Set(value As String)
            mTSEFinalSignatur = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the row of account pID whose FINISH is False. Should several such rows exist, the loop
    ''' leaves the values of the last one read; with none, the fields keep what they held before.
    ''' </summary>
    Friend Sub LoadTSEInformation(ByVal pID As Integer)
        Dim SqlStr As String = "SELECT  TSETRANSID, " &
                "TSESIGNATURCOUNTER, " &
                "TSESIGNATUR, " &
                "TSESERIALNUMBER, " &
                "TSEDATEFORMAT, " &
                "TSEALGORITHM, " &
                "TSEPUBKEY, " &
                "TSEBEGIN, " &
                "TSEFINISH, " &
                "TSECAPTION, " &
                "TSEFINALTRANSID, " &
                "TSEFINALSIGNATURCOUNTER, " &
                "TSEFINALSIGNATUR, " &
                "TSEFINALBEGIN, " &
                "TSEFINALEND, " &
                "TSEFINALCAPTION," &
                "ID " &
                "FROM KONTENSignatur  WHERE KontoID=" & pID & " AND FINISH={!}"
        Dim rdr As OleDb.OleDbDataReader
        ' Only the FINISH placeholder is filled here, because pID is already concatenated into the
        ' text.
        SqlStr = ConDB.ImplantSQL(SqlStr, False)
        rdr = ConDB.ReaderRead(SqlStr)

        While rdr.Read
            With Fl
                mTSETransactionID = GetString(0, rdr)
                mTSETransactionCounter = GetInt(1, rdr)
                mTSESignatur = GetString(2, rdr)
                mTSESerialNumber = GetString(3, rdr)
                mTSEDateFormat = GetString(4, rdr)
                mTSESigAlgorithm = GetString(5, rdr)
                mTSEPublicKey = GetString(6, rdr)
                mTSEBegin = GetString(7, rdr)
                mTSEFinish = GetString(8, rdr)
                mTSECaption = GetString(9, rdr)
                mTSEFinalTRANSID = GetString(10, rdr)
                mTSEFinalSignaturCounter = GetInt(11, rdr)
                mTSEFinalSignatur = GetString(12, rdr)
                mTSEFinalBEGIN = GetString(13, rdr)
                mTSEFinalEND = GetString(14, rdr)
                mTSEFinalCaption = GetString(15, rdr)
                m_ID = GetInt(16, rdr)
            End With
        End While
        ConDB.ReaderClos(rdr)
    End Sub

    ''' <summary>
    ''' With Update True, the row of KontoNr is rewritten and 0 is returned; otherwise a new row is
    ''' inserted, and its key becomes ID and the result. A failure shows and logs a message and also
    ''' returns 0, so only the insert path yields a nonzero result.
    ''' </summary>
    Friend Function SaveKontoSignatur(ByVal KontoNr As Integer, ByVal Update As Boolean) As Integer
        Dim Sql As String = ""
        Try
            If Update = True Then
                Sql = "UPDATE KontenSignatur SET  TSETRANSID={$}," &
                      "TSESIGNATURCOUNTER={$}," &
                      "TSESIGNATUR={$}," &
                      "TSEBEGIN={$}," &
                      "TSEFINISH={$}," &
                      "TSECAPTION={$}," &
                      "TSESERIALNUMBER={$}," &
                      "TSEALGORITHM={$}," &
                      "TSEDATEFORMAT={$}," &
                      "TSEPUBKEY={$}," &
                      "TSEFINALTRANSID={$}," &
                      "TSEFINALSIGNATURCOUNTER={$}," &
                      "TSEFINALSIGNATUR={$}," &
                      "TSEFINALBEGIN={$}," &
                      "TSEFINALEND={$}," &
                      "TSEFINALCAPTION={$}" &
                      "WHERE KontoID={#};"

                ' Arguments fill the placeholders in order, with KontoNr last for the WHERE
                ' clause, whereas the insert below puts KontoNr first.
                Sql = ConDB.ImplantSQL(Sql, mTSETransactionID, mTSETransactionCounter, mTSESignatur, mTSEBegin, mTSEFinish, mTSECaption,
                                       mTSESerialNumber, mTSESigAlgorithm, mTSEDateFormat, mTSEPublicKey, mTSEFinalTRANSID, mTSEFinalSignaturCounter, mTSEFinalSignatur,
                                       mTSEFinalBEGIN, mTSEFinalEND, mTSEFinalCaption, KontoNr)
                ConDB.ExecuteNQ(Sql)
                Return 0
            Else
                Sql = "INSERT INTO KontenSignatur (KontoID, TSETRANSID,TSESIGNATURCOUNTER,TSESIGNATUR,TSEBEGIN,TSEFINISH,TSECAPTION,TSESERIALNUMBER,TSEALGORITHM,TSEDATEFORMAT,TSEPUBKEY,TSEFINALTRANSID,TSEFINALSIGNATURCOUNTER,TSEFINALSIGNATUR,TSEFINALBEGIN,TSEFINALEND,TSEFINALCAPTION) VALUES({#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$});"
                Sql = ConDB.ImplantSQL(Sql, KontoNr, mTSETransactionID, mTSETransactionCounter, mTSESignatur, mTSEBegin, mTSEFinish, mTSECaption,
                                       mTSESerialNumber, mTSESigAlgorithm, mTSEDateFormat, mTSEPublicKey, mTSEFinalTRANSID, mTSEFinalSignaturCounter, mTSEFinalSignatur,
                                       mTSEFinalBEGIN, mTSEFinalEND, mTSEFinalCaption)
                m_ID = ConDB.ExecuteQKey(Sql)
                SaveKontoSignatur = m_ID
            End If

        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Mel.Message("KontoSignatur kann nicht gespeichert werden. Konto: " & KontoNr.ToString)
            Fl.SchreibProblemLog("KontoSignatur kann nicht gespeichert werden. Konto: " & KontoNr.ToString)
            SaveKontoSignatur = 0
        End Try
    End Function

End Class
