' Loads, saves and totals guest accounts from the Konten table, together with one TSE signature
' record per account kept in KontenSignatur. ClsKontoSignatur holds the signature values of one
' account and reads or writes its row. ClsKonto extends the address base with billing data and
' loads itself, its signature and its bookings from an account number. On a first save it may
' start a German TSE transaction, and it inserts the signature row only once the new account id
' exists. ClsKonten collects every account of one guest, creating one when none exists, and sums
' their balances.
Imports System.Text

''' <summary>
''' Holds the TSE transaction data for one account: the start values (transaction id, counter,
''' signature, begin/finish) and a second set of Final values; both sets are read and written as one
''' KontenSignatur row.
''' </summary>
Class ClsKontoSignatur
    ''' <summary>
    ''' Database key of the KontenSignatur row; filled by LoadTSEInformation or by the insert in
    ''' SaveKontoSignatur, and stays 0 until then.
    ''' </summary>
    Private m_ID As Integer = 0
    Private mTSETransactionID As String = ""
    Private mTSETransactionCounter As Integer = 0
    Private mTSECaption As String = ""
    Private mTSEStatus As Integer = 0
    Private mTSESerialNumber As String = ""
    Private mTSEBegin As String = ""
    Private mTSEFinish As String = ""
    Private mTSESignatur As String = ""
    ''' <summary>
    ''' The fields from here on have no initializer, so they stay Nothing until loaded or assigned.
    ''' </summary>
    Private mTSEPublicKey As String
    Private mTSESigAlgorithm As String
    Private mTSEDateFormat As String
    Private mTSEFinalBEGIN As String
    Private mTSEFinalEND As String
    Private mTSEFinalTRANSID As String
    Private mTSEFinalSignaturCounter As Integer
    Private mTSEFinalCaption As String
    Private mTSEFinalSignatur As String

    Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Property TSEStatus() As Integer
        Get
            Return mTSEStatus
        End Get
        Set(ByVal value As Integer)
            mTSEStatus = value
        End Set
    End Property
    Property TSECaption() As String
        Get
            Return mTSECaption
        End Get
        Set(ByVal value As String)
            mTSECaption = value
        End Set
    End Property
    Property TSETransactionID() As String
        Get
            Return mTSETransactionID
        End Get
        Set(ByVal value As String)
            mTSETransactionID = value
        End Set
    End Property
    Property TSETransactionCounter() As Integer
        Get
            Return mTSETransactionCounter
        End Get
        Set(ByVal value As Integer)
            mTSETransactionCounter = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the same field as TSESerialNumber, so both properties always show the same
    ''' value.
    ''' </summary>
    Property SerialNumber() As String
        Get
            Return mTSESerialNumber
        End Get
        Set(ByVal value As String)
            mTSESerialNumber = value
        End Set
    End Property
    Property TSEPublicKey() As String
        Get
            Return mTSEPublicKey
        End Get
        Set(ByVal value As String)
            mTSEPublicKey = value
        End Set
    End Property
    Property TSESigAlgorithm() As String
        Get
            Return mTSESigAlgorithm
        End Get
        Set(ByVal value As String)
            mTSESigAlgorithm = value
        End Set
    End Property
    Property TSEDateFormat() As String
        Get
            Return mTSEDateFormat
        End Get
        Set(ByVal value As String)
            mTSEDateFormat = value
        End Set
    End Property
    Property TSEBEGIN() As String
        Get
            Return mTSEBegin
        End Get
        Set(ByVal value As String)
            mTSEBegin = value
        End Set
    End Property
    Property TSEFINISH() As String
        Get
            Return mTSEFinish
        End Get
        Set(ByVal value As String)
            mTSEFinish = value
        End Set
    End Property
    Property TSESIGNATUR() As String
        Get
            Return mTSESignatur
        End Get
        Set(ByVal value As String)
            mTSESignatur = value
        End Set
    End Property
    Property TSESerialNumber() As String
        Get
            Return mTSESerialNumber
        End Get
        Set(ByVal value As String)
            mTSESerialNumber = value
        End Set
    End Property

    Property TSEFinalBEGIN() As String
        Get
            Return mTSEFinalBEGIN
        End Get
        Set(ByVal value As String)
            mTSEFinalBEGIN = value
        End Set
    End Property
    Property TSEFinalEND() As String
        Get
            Return mTSEFinalEND
        End Get
        Set(ByVal value As String)
            mTSEFinalEND = value
        End Set
    End Property
    Property TSEFinalTRANSID() As String
        Get
            Return mTSEFinalTRANSID
        End Get
        Set(ByVal value As String)
            mTSEFinalTRANSID = value
        End Set
    End Property
    Property TSEFinalSignaturCounter() As Integer
        Get
            Return mTSEFinalSignaturCounter
        End Get
        Set(ByVal value As Integer)
            mTSEFinalSignaturCounter = value
        End Set
    End Property

    Property TSEFinalCaption() As String
        Get
            Return mTSEFinalCaption
        End Get
        Set(ByVal value As String)
            mTSEFinalCaption = value
        End Set
    End Property

    Property TSEFinalSignatur() As String
        Get
            Return mTSEFinalSignatur
        End Get
        Set(ByVal value As String)
            mTSEFinalSignatur = value
        End Set
    End Property

    ''' <summary>
    ''' Fills all fields from the unfinished signature row of account pID. If several rows match,
    ''' the last one read wins; if none match, every field keeps its previous value.
    ''' </summary>
    Friend Sub LoadTSEInformation(ByVal pID As Integer)
        ' FINISH={!} is filled with the False passed on the next line, so only rows whose FINISH
        ' is false are selected.
        Dim SQL As String = "SELECT  TSETRANSID, TSESIGNATURCOUNTER, TSESIGNATUR, TSESERIALNUMBER, TSEDATEFORMAT, TSEALGORITHM, TSEPUBKEY, TSEBEGIN, TSEFINISH, TSECAPTION, TSEFINALTRANSID, TSEFINALSIGNATURCOUNTER, TSEFINALSIGNATUR, TSEFINALBEGIN, TSEFINALEND, TSEFINALCAPTION,ID FROM KONTENSignatur  WHERE KontoID=" & pID & " AND FINISH={!}"
        SQL = Fl.ImplantSQL(SQL, False)
        Dim Rdr As OleDb.OleDbDataReader
        Rdr = Con.ReaderRead(SQL)
        Do While Rdr.Read
            With Fl
                mTSETransactionID = .GetString(0, Rdr)
                mTSETransactionCounter = .GetInt(1, Rdr)
                mTSESignatur = .GetString(2, Rdr)
                mTSESerialNumber = .GetString(3, Rdr)
                mTSEDateFormat = .GetString(4, Rdr)
                mTSESigAlgorithm = .GetString(5, Rdr)
                mTSEPublicKey = .GetString(6, Rdr)
                mTSEBegin = .GetString(7, Rdr)
                mTSEFinish = .GetString(8, Rdr)
                mTSECaption = .GetString(9, Rdr)
                mTSEFinalTRANSID = .GetString(10, Rdr)
                mTSEFinalSignaturCounter = .GetInt(11, Rdr)
                mTSEFinalSignatur = .GetString(12, Rdr)
                mTSEFinalBEGIN = .GetString(13, Rdr)
                mTSEFinalEND = .GetString(14, Rdr)
                mTSEFinalCaption = .GetString(15, Rdr)
                ' ID is read last because it is the final column in the SELECT list.
                m_ID = .GetInt(16, Rdr)
            End With
        Loop
        ' The reader is closed after the loop; an exception inside the loop would leave it open,
        ' since there is no Try here.
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Writes the current field values for account KontoNr. With Update = True it changes the
    ''' existing row and returns 0; otherwise it inserts a row and returns the new key, which is
    ''' also stored in m_ID. Any failure is reported and logged, and 0 is returned, so 0 alone does
    ''' not tell success from failure on the update path.
    ''' </summary>
    Friend Function SaveKontoSignatur(ByVal KontoNr As Integer, ByVal Update As Boolean) As Integer
        Dim SQL As String = ""
        Try
            If Update = True Then
                ' The update matches on KontoID, not on ID, so every signature row of that account
                ' receives these values.
                SQL = "UPDATE KontenSignatur SET  TSETRANSID={$},TSESIGNATURCOUNTER={$},TSESIGNATUR={$},TSEBEGIN={$},TSEFINISH={$},TSECAPTION={$},TSESERIALNUMBER={$},TSEALGORITHM={$},TSEDATEFORMAT={$},TSEPUBKEY={$},TSEFINALTRANSID={$},TSEFINALSIGNATURCOUNTER={$},TSEFINALSIGNATUR={$},TSEFINALBEGIN={$},TSEFINALEND={$},TSEFINALCAPTION={$}WHERE KontoID={#};"
                ' The values follow the order of the {…} markers in the text above, with KontoNr
                ' last for the WHERE clause; adding a column means adding its value at the same
                ' position.
                SQL = Fl.ImplantSQL(SQL, mTSETransactionID, mTSETransactionCounter, mTSESignatur, mTSEBegin, mTSEFinish, mTSECaption, mTSESerialNumber, mTSESigAlgorithm, mTSEDateFormat, mTSEPublicKey, mTSEFinalTRANSID, mTSEFinalSignaturCounter, mTSEFinalSignatur, mTSEFinalBEGIN, mTSEFinalEND, mTSEFinalCaption, KontoNr)
                Con.ExecuteNQ(SQL)
                Return 0
            Else
                SQL = "INSERT INTO KontenSignatur (KontoID, TSETRANSID,TSESIGNATURCOUNTER,TSESIGNATUR,TSEBEGIN,TSEFINISH,TSECAPTION,TSESERIALNUMBER,TSEALGORITHM,TSEDATEFORMAT,TSEPUBKEY,TSEFINALTRANSID,TSEFINALSIGNATURCOUNTER,TSEFINALSIGNATUR,TSEFINALBEGIN,TSEFINALEND,TSEFINALCAPTION) VALUES({#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$});"
                ' Here KontoNr comes first because KontoID is the first column of the INSERT.
                SQL = Fl.ImplantSQL(SQL, KontoNr, mTSETransactionID, mTSETransactionCounter, mTSESignatur, mTSEBegin, mTSEFinish, mTSECaption, mTSESerialNumber, mTSESigAlgorithm, mTSEDateFormat, mTSEPublicKey, mTSEFinalTRANSID, mTSEFinalSignaturCounter, mTSEFinalSignatur, mTSEFinalBEGIN, mTSEFinalEND, mTSEFinalCaption)
                m_ID = Con.ExecuteQKey(SQL)
                Return m_ID
            End If

        Catch
            ' Marks the error as already handled before the message and the log entry are written.
            gbl_ErrorBehandelt = True
            Mel.Message("KontoSignatur kann nicht gespeichert werden. Konto: " & KontoNr.ToString)
            Fl.SchreibProblemLog("KontoSignatur kann nicht gespeichert werden. Konto: " & KontoNr.ToString)
            Return 0
        End Try
    End Function

End Class
''' <summary>
''' A guest account: the address fields come from ClsAdresse, and this class adds billing number,
''' balance, type, tax ids, credit-note data, the bookings and the TSE signature.
''' </summary>
Class ClsKonto

    Inherits ClsAdresse

    '==================================================
#Region " Class Variables "

    ''' <summary>
    ''' Filled with the account's bookings by LoadKonto, or with an empty collection by the
    ''' parameterless constructor.
    ''' </summary>
    Friend Buchungen As ClsBuchungen

#End Region

#Region " local variables "

    ''' <summary>
    ''' Shared by LoadKonto; SaveKonto and the other methods use their own local readers.
    ''' </summary>
    Dim Rdr As OleDb.OleDbDataReader
    Dim mKontoNr As Integer = 0
    Dim mGastID As Integer = 0
    ''' <summary>
    ''' Taken from the configuration when the object is created and written with every update and
    ''' insert.
    ''' </summary>
    Dim mCID As String = Cnf.CID
    Dim mBillNr As String = ""
    ''' <summary>
    ''' The first two characters of the stored bill number; LoadKonto splits them off and SaveKonto
    ''' joins them back.
    ''' </summary>
    Dim mBillNrPrefix As String = ""
    ''' <summary>
    ''' MinDatum marks that there is no bill date yet; LoadKonto also sets it when the stored bill
    ''' number is too short.
    ''' </summary>
    Dim mBillDate As Date = MinDatum
    Dim mSaldo As Decimal = 0.0
    Dim mKontenTyp As KontoTypen
    Dim mBerechnet As Boolean = False
    Dim mAdresszeile As String = ""
    Dim mBillType As Integer = 0
    Dim mSteuerNr As String = ""
    Dim mUmsatzSteuerID As String = ""
    Dim mGutschriftNr As String = ""
    Dim mIsGutschrift As Boolean = False
    ''' <summary>
    ''' Created with every account, so KontoSignatur is never Nothing unless it is replaced through
    ''' its setter.
    ''' </summary>
    Private mKontoSignatur As New ClsKontoSignatur

#End Region
#Region " Constructor "

    ''' <summary>
    ''' Creates an unsaved account with an empty bookings collection; nothing is read from the
    ''' database.
    ''' </summary>
    Friend Sub New()

        Buchungen = New ClsBuchungen

    End Sub

    ''' <summary>
    ''' Loads the account only for a positive number. For 0 or less, nothing is loaded and Buchungen
    ''' is not created in this constructor.
    ''' </summary>
    Friend Sub New(ByVal KontoNr As Integer)

        MyBase.New()

        If KontoNr > 0 Then 'Wenn Loadkonto über Gast oder ArL
            mKontoNr = KontoNr
            LoadKonto()
        End If

    End Sub

#End Region
#Region " Public Subs "

#Region " Load Konto "

    ''' <summary>
    ''' Reads the Konten row for mKontoNr, then the signature and the bookings. If no row exists,
    ''' the fields keep their defaults, but the signature and bookings are still looked up for that
    ''' number.
    ''' </summary>
    Private Sub LoadKonto()

        Dim sFields As String = "GastID,KontoID,Saldo,BillNr,BillDate,Anrede,Titel,Vorname,Name1,Name2,Nation,Plz,Ort,StrasseNr,Land,KontenTyp,Berechnet,NationKurz,LandKurz,BillType,SteuerNr,UmsatzsteuerID,GutschriftNr,IsGutschrift "
        Dim SQL As String = "Select " & sFields & " From Konten WHERE KontoID = " & mKontoNr.ToString & ";"

        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then
            Dim sBillNr As String
            With Fl
                mGastID = .GetInt(0, Rdr)
                mKontoNr = .GetInt(1, Rdr)
                mSaldo = .GetDec(2, Rdr)
                sBillNr = .GetString(3, Rdr) 'Inklusiv 2-Letter Code für den Land-Präfix
                ' Splits the stored number into country prefix and bill number, e.g. "DE1234"
                ' gives prefix "DE" and BillNr "1234". A value of two characters or less counts as
                ' no bill, so the bill date is reset as well.
                If sBillNr.Trim.Length > 2 Then
                    mBillNrPrefix = sBillNr.Substring(0, 2)
                    mBillNr = sBillNr.Substring(2)
                    mBillDate = .GetDate(4, Rdr)
                Else
                    mBillNrPrefix = ""
                    mBillNr = ""
                    mBillDate = MinDatum
                End If
                Anrede = .GetString(5, Rdr)
                Titel = .GetString(6, Rdr)
                Vorname = .GetString(7, Rdr)
                Name1 = .GetString(8, Rdr)
                Name2 = .GetString(9, Rdr)
                Nation = .GetString(10, Rdr)
                PLZ = .GetString(11, Rdr)
                Ort = .GetString(12, Rdr)
                Strasse = .GetString(13, Rdr)
                Land = .GetString(14, Rdr)
                ' The stored integer is assigned to the KontoTypen enumeration field.
                mKontenTyp = .GetInt(15, Rdr)
                mBerechnet = .GetBool(16, Rdr)
                NationKurz = .GetString(17, Rdr)
                LandKurz = .GetString(18, Rdr)
                mBillType = .GetInt(19, Rdr)
                mSteuerNr = .GetString(20, Rdr)
                mUmsatzSteuerID = .GetString(21, Rdr)
                mGutschriftNr = .GetString(22, Rdr)
                mIsGutschrift = .GetBool(23, Rdr)
            End With

        End If

        ' The reader must be closed before the signature query on the next line opens another one.
        Con.ReaderClos(Rdr)

        ' Uses the KontoNr property, which returns the mKontoNr read from the row just above.
        mKontoSignatur.LoadTSEInformation(KontoNr)

        ' Bookings are loaded last, under the account number that is now set.
        Buchungen = New ClsBuchungen(mKontoNr)

    End Sub

#End Region
#Region " Save Konto "

    'Sichert das Konto, falls nötig wird ein Initial Insert ausgeführt
    Friend Function SaveKonto(Optional ByVal NeuErzingen As Boolean = False) As Integer

        Try
            ' A guest id of at least 1 is required both for the lookup of an open account and for
            ' the insert.
            If mGastID < 1 Then
                'Beim Anlegen eines Kontos mit Saveaccount muss die GastID oben stimmen
                Throw New Exception("Konto Speichern ohne GastID!")  'Abbruch
            End If
            Dim SQL As String
            ' The prefix is only written together with a bill number; with an empty BillNr, an
            ' empty string is stored even if a prefix exists.
            Dim sBillNr As String = If(mBillNr = "", "", mBillNrPrefix & mBillNr)
            ' When no account number is set and NeuErzingen is False, an open (Berechnet = false)
            ' account of the same guest is looked up and reused, so the save becomes an update of
            ' it. NeuErzingen = True skips the lookup and always inserts when mKontoNr is 0.
            If Not NeuErzingen And mKontoNr = 0 Then
                'Nur wenn Konto neu erzeugt wird, ist KontoNr = 0, ansonsten prüfen, ob es vorhanden ist
                If mKontoNr > 0 Then
                    mKontoNr = Con.ExecuteSCInt("SELECT KontoID FROM Konten WHERE KontoID=" & mKontoNr.ToString & ";")
                ElseIf mGastID > 0 And mKontoNr = 0 Then
                    SQL = Fl.ImplantSQL("SELECT KontoID FROM Konten WHERE GastID={#} AND Berechnet={!};", mGastID, False)
                    mKontoNr = Con.ExecuteSCInt(SQL)
                End If
            End If
            ' For an existing account, the balance is recomputed from the bookings before the
            ' update instead of trusting mSaldo, e.g. bookings of 10, 25 and a cancelled 5 give
            ' 35.
            If mKontoNr > 0 Then
                'Konto bereits vorhanden, Update
                SQL = "SELECT Sum(Gpreis) AS Saldo FROM Buchungen WHERE KontenID ={#} AND Storno ={!};"
                SQL = Fl.ImplantSQL(SQL, mKontoNr, False)
                mSaldo = 0
                Dim lRDR As OleDb.OleDbDataReader
                lRDR = Con.ReaderRead(SQL)
                If lRDR.Read Then
                    ' If no rows match, the sum may come back empty and mSaldo is filled from that
                    ' value.
                    mSaldo = Fl.GetDec(0, lRDR)
                End If
                Con.ReaderClos(lRDR)
                SQL = "UPDATE Konten SET GastID={#},CID={$},BillNr={$},BillDate={@}, Saldo={€}, NationKurz={$}, LandKurz={$}, Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, StrasseNr={$}, Nation={$}, Plz={$}, Ort={$},Land={$}, KontenTyp={#},Berechnet={!},BillType={#},SteuerNr={$},UmsatzSteuerID={$},GutschriftNr={$},IsGutschrift={!} " _
                & "WHERE KontoID={#};"
                ' The values follow the order of the markers; mKontoNr at the end belongs to the
                ' WHERE clause.
                SQL = Fl.ImplantSQL(SQL, _
                                    mGastID, mCID, sBillNr, mBillDate, mSaldo, NationKurz, LandKurz, _
                                    Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, _
                                    PLZ, Ort, Land, CInt(mKontenTyp), mBerechnet, mBillType, mSteuerNr, mUmsatzSteuerID, mGutschriftNr, mIsGutschrift, mKontoNr)
                Con.ExecuteNQ(SQL)
                Return mKontoNr
            Else
                'Bei DE muss das Initial insert gemacht werden (Start)
                If SignaturKontoHandlingDE() = False Then Return 0
                'Bei DE nur, wenn OK
                mSaldo = 0.0
                'Konto ist neu, Insert
                SQL = "INSERT INTO Konten (GastID, CID, BillNr, BillDate, Saldo, NationKurz, LandKurz, Anrede, Titel, Vorname, Name1, Name2, StrasseNr, Nation, Plz, Ort, Land, KontenTyp, berechnet,BillType,SteuerNr,UmsatzSteuerID,GutschriftNr,IsGutschrift ) " _
                & "VALUES({#},{$},{$},{@},{€},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{#},{!},{#},{$},{$},{$},{!});"
                SQL = Fl.ImplantSQL(SQL, _
                                    mGastID, mCID, sBillNr, mBillDate, mSaldo, NationKurz, LandKurz, _
                                    Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, _
                                    PLZ, Ort, Land, CInt(mKontenTyp), mBerechnet, mBillType, mSteuerNr, mUmsatzSteuerID, mGutschriftNr, mIsGutschrift)
                ' The key of the inserted row becomes the account number used for the signature
                ' row below.
                mKontoNr = Con.ExecuteQKey(SQL)

                'Insertieren in KontoSignatur
                If Fl.TSE_GetSignaturUnitCompany = ClsFuncLib.eSignaturUnit.SignaturDE Then
                    ' The signature values set by SignaturKontoHandlingDE can only be written now,
                    ' because they need the new account id.
                    mKontoSignatur.SaveKontoSignatur(mKontoNr, False)

                    ' Builds a fresh account from the database, so the TSE check works with the
                    ' stored row, its signature and its bookings, not with this object.
                    Dim neu As ClsKonto = New ClsKonto(mKontoNr)
                    Dim TSE_Aktion As New clsTSE_SignaturDE(neu)
                    TSE_Aktion.CheckSendTSEData(neu)
                End If
                'Konto neu, denn Insert
                Return mKontoNr
            End If

        Catch ex As Exception
            ' The actual exception is not logged; only the account and guest numbers are.
            gbl_ErrorBehandelt = True
            Mel.Message(129)
            Fl.SchreibProblemLog("Konto kann nicht gespeichert werden. Konto: " & mKontoNr.ToString & " GastID: " & mGastID.ToString)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Starts the TSE transaction for this account when the company's signature unit is SignaturDE,
    ''' and copies the result into mKontoSignatur. Returns True for other units and True when a
    ''' transaction id already exists. Returns False when the start fails or throws.
    ''' </summary>
    Friend Function SignaturKontoHandlingDE() As Boolean

        Dim oKey As Boolean = False

        If Fl.TSE_GetSignaturUnitCompany = ClsFuncLib.eSignaturUnit.SignaturDE Then

            Try  'TSE-Value erzeugen und Konten-Signatur speichern
                Dim TSE_Aktion As New clsTSE_SignaturDE(Me)
                ' The table setting passed to WriteTSE for the start write.
                Dim WorkTable As eTabelle = eTabelle.ProcessUndBuchungen

                If Not IsNothing(TSE_Aktion) Then

                    Cursor.Current = Cursors.WaitCursor
                    ' Only an account without a transaction id starts a new one; an empty id is
                    ' how "not started yet" is detected.
                    If mKontoSignatur.TSETransactionID = "" Then
                        If TSE_Aktion.WriteTSE(WorkTable, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.StartWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung, clsTSE_SignaturDE.eTseDBType.Process, False, True) = True Then 'Bestellung
                            'Signatur Kontosverwaltung
                            mKontoSignatur.TSETransactionID = TSE_Aktion.TSEID
                            mKontoSignatur.TSETransactionCounter = TSE_Aktion.TSECounter
                            mKontoSignatur.TSECaption = TSE_Aktion.TSECaption
                            mKontoSignatur.TSEStatus = TSE_Aktion.TSEStatus
                            mKontoSignatur.TSESerialNumber = TSE_Aktion.TSEUnitSerialNumber
                            ' An existing begin time is kept, so a restart does not overwrite the
                            ' original start.
                            If mKontoSignatur.TSEBEGIN = "" Then mKontoSignatur.TSEBEGIN = TSE_Aktion.TSEBegin
                            mKontoSignatur.TSEFINISH = TSE_Aktion.TSEFinish
                            mKontoSignatur.TSESIGNATUR = TSE_Aktion.TSESigantur
                            mKontoSignatur.TSEDateFormat = TSE_Aktion.TSEDateFormat
                            mKontoSignatur.TSESigAlgorithm = TSE_Aktion.TSEAlgorithm
                            mKontoSignatur.TSEPublicKey = TSE_Aktion.TSEPublicKey
                            oKey = True
                        Else
                            oKey = False
                            If Not IsNothing(TSE_Aktion) Then
                                ' On failure, the TSE object's caption is shown as the error text
                                ' when it is not empty.
                                If TSE_Aktion.TSECaption <> "" Then
                                    Mel.Message(TSE_Aktion.TSECaption)
                                End If
                            End If
                        End If
                    Else
                        oKey = True
                    End If
                    ' The wait cursor is reset both here and in the Catch, so it is not left on
                    ' after an error.
                    Cursor.Current = Cursors.Default
                End If

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                gbl_ErrorBehandelt = True
                Mel.Message("KontoSignatur kann nicht gestartet werden. Konto: " & mKontoNr.ToString)
                Fl.SchreibProblemLog("KontoSignatur kann nicht gestartet werden. Konto: " & mKontoNr.ToString & " " & ex.Message)
            End Try
        Else
            oKey = True
        End If
        Return oKey

    End Function
   
#End Region
#Region " Adresse "

    ''' <summary>
    ''' Joins the non-empty address parts, in a fixed order, into one line, each trimmed and
    ''' followed by a space, so a non-empty result ends in a space.
    ''' </summary>
    Private Sub MachAdresszeile()

        Dim Zeile As New StringBuilder(100)

        If Not Fl.IsLeerStr(Anrede) Then Zeile.Append(Anrede.Trim & " ")
        If Not Fl.IsLeerStr(Titel) Then Zeile.Append(Titel.Trim & " ")
        If Not Fl.IsLeerStr(Vorname) Then Zeile.Append(Vorname.Trim & " ")
        If Not Fl.IsLeerStr(Name1) Then Zeile.Append(Name1.Trim & " ")
        If Not Fl.IsLeerStr(Name2) Then Zeile.Append(Name2.Trim & " ")
        If Not Fl.IsLeerStr(Strasse) Then
            ' Line breaks in the street field are flattened, e.g. "Main St" & CR & LF & "5" gives
            ' "Main St 5": CR becomes a space and LF is dropped.
            Dim StrBereinigt As String = Strasse.Replace(Chr(13), " "c)
            StrBereinigt = StrBereinigt.Replace(Chr(10), "")
            Zeile.Append(StrBereinigt.Trim & " ")
        End If
        If Not Fl.IsLeerStr(PLZ) Then Zeile.Append(PLZ.Trim & " ")
        If Not Fl.IsLeerStr(Ort) Then Zeile.Append(Ort.Trim & " ")

        mAdresszeile = Zeile.ToString
        Zeile = Nothing

    End Sub

#End Region
#Region " Overriden Methods "
    ''' <summary>
    ''' Returns the account number, so a list or log shows the account by its number.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return mKontoNr.ToString

    End Function

#End Region
#End Region
    '==================================================

#Region " Properties "

    Friend Property KontoSignatur() As ClsKontoSignatur
        Get
            Return mKontoSignatur
        End Get
        Set(ByVal value As ClsKontoSignatur)
            mKontoSignatur = value
        End Set
    End Property

    Friend Property IsGutschrift() As Boolean
        Get
            Return mIsGutschrift
        End Get
        Set(ByVal Value As Boolean)
            mIsGutschrift = Value
        End Set
    End Property
    Friend Property GutschriftNr() As String
        Get
            Return mGutschriftNr
        End Get
        Set(ByVal Value As String)
            mGutschriftNr = Value
        End Set
    End Property

    Friend Property SteuerNr() As String
        Get
            Return mSteuerNr
        End Get
        Set(ByVal Value As String)
            mSteuerNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property UmsatzsteuerID() As String
        Get
            Return mUmsatzSteuerID
        End Get
        Set(ByVal Value As String)
            mUmsatzSteuerID = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt on every read, so it always reflects the current address fields.
    ''' </summary>
    Friend ReadOnly Property Adresszeile() As String
        Get
            MachAdresszeile()
            Return mAdresszeile
        End Get
    End Property
    Friend Property Berechnet() As Boolean
        Get
            Return mBerechnet
        End Get
        Set(ByVal Wert As Boolean)
            mBerechnet = Wert
        End Set
    End Property
    Friend Property BillType() As Integer
        Get
            Return mBillType
        End Get
        Set(ByVal Wert As Integer)
            mBillType = Wert
        End Set
    End Property
    Friend Property KontenTyp() As KontoTypen
        Get
            Return mKontenTyp
        End Get
        Set(ByVal Wert As KontoTypen)
            mKontenTyp = Wert
        End Set
    End Property
    Friend Property KontoNr() As Integer
        Get
            Return mKontoNr
        End Get
        Set(ByVal Wert As Integer)
            mKontoNr = Wert
        End Set
    End Property
    Friend Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Wert As Integer)
            mGastID = Wert
        End Set
    End Property
    ''' <summary>
    ''' Setting the bill number clears the country prefix. Once the number is set directly, it is
    ''' saved without a prefix, e.g. loaded "DE100" then set to "200" is stored as "200".
    ''' </summary>
    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Wert As String)
            mBillNr = Wert
            mBillNrPrefix = ""
        End Set
    End Property
    Friend Property BillDate() As Date
        Get
            Return mBillDate
        End Get
        Set(ByVal Wert As Date)
            mBillDate = Wert
        End Set
    End Property
    ''' <summary>
    ''' SaveKonto overwrites this value on save: with the sum of bookings for an existing account,
    ''' or with 0 for a new one.
    ''' </summary>
    Friend Property Saldo() As Decimal
        Get
            Return mSaldo
        End Get
        Set(ByVal Wert As Decimal)
            mSaldo = Wert
        End Set
    End Property
#End Region

    ''' <summary>
    ''' True when the account has at least one booking dated 30 seconds or more in the past, e.g. at
    ''' 12:00:30 any booking at or before 12:00:00 counts. The in-memory Buchungen must be loaded
    ''' and non-empty, otherwise the database is not queried and False is returned.
    ''' </summary>
    Friend Function CheckTSE_ArticleSend() As Boolean

        Dim oKey As Boolean = False
        ' Negative, so AddSeconds moves the threshold into the past.
        Dim SecondsDelay As Integer = -30
        If Not IsNothing(Buchungen) Then
            If Buchungen.Count > 0 Then
                Dim TimeToExceed As Date = Date.Now.AddSeconds(SecondsDelay)
                Dim sql As String = "SELECT COUNT(BuchID) FROM Buchungen WHERE KontenID={#} AND Buchdatum <={§}"
                sql = Fl.ImplantSQL(sql, Me.KontoNr, TimeToExceed)
                Dim NumOfArticleToExceed As Integer = Con.ExecuteSCInt(sql)
                If NumOfArticleToExceed > 0 Then oKey = True
            End If
        End If
        Return oKey

    End Function

End Class

''' <summary>
''' All accounts of one guest as a list of ClsKonto, together with the open balance (SaldoTotal) and
''' the total over all accounts (Umsatz).
''' </summary>
Class ClsKonten

    Inherits CollectionBase

#Region " Class Variables "
    Dim mSaldoTotal As Decimal = 0.0
    Dim mUmsatz As Decimal = 0.0
    Dim arrKontoID() As Integer
    Dim KontenVorhanden As Boolean
    Dim mGastID As Integer
    Private Counter As Integer

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Creates an empty list without touching the database; mGastID stays 0.
    ''' </summary>
    Friend Sub New()

        Me.List.Clear()

    End Sub

    ''' <summary>
    ''' Reads the guest's account ids, creates one account through the booking logic if there are
    ''' none, then loads each account and adds it to the list while building the totals.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer)

        Counter = 0
        KontenVorhanden = False
        mGastID = GastID

        Me.List.Clear()

        Dim SQL As String = "Select KontoID From Konten WHERE GastID ={#} ORDER BY Berechnet, KontoID;"
        Dim WorkRdr As OleDb.OleDbDataReader
        Dim KontoID As Integer
        ' Only GastID has a marker in this query; the extra False argument has no marker to fill.
        SQL = Fl.ImplantSQL(SQL, GastID, False)
        WorkRdr = Con.ReaderRead(SQL)

        With Fl
            Do While WorkRdr.Read
                KontoID = .GetInt(0, WorkRdr)
                ' The array grows by one slot per row, so it always holds exactly Counter ids.
                ReDim Preserve arrKontoID(Counter)
                arrKontoID(Counter) = KontoID
                Counter += 1
                KontenVorhanden = True
            Loop
        End With

        Con.ReaderClos(WorkRdr)

        Dim Konto As ClsKonto
        Dim neueKontonr As Integer

        'Wenn Gast beim Confirmson noch kein Konto besitzt, nun ein Konto anlegen
        If KontenVorhanden = False Then
            ' Here no row was found, so Counter is still 0 and the new id goes into the single
            ' slot.
            neueKontonr = Blog.Buchung.KontoNeu(GastID)
            ReDim Preserve arrKontoID(0)
            arrKontoID(Counter) = neueKontonr
            KontenVorhanden = True
        End If

        ' Counter is reused as the loop index, so after construction it no longer holds the number
        ' of ids read.
        For Counter = 0 To arrKontoID.GetUpperBound(0)
            Konto = New ClsKonto(arrKontoID(Counter))
            ' Only accounts not yet billed add to SaldoTotal; every account adds to Umsatz.
            If Konto.Berechnet = False Then
                mSaldoTotal += Konto.Saldo
            End If
            mUmsatz += Konto.Saldo
            Me.List.Add(Konto)
        Next

    End Sub

    ''' <summary>
    ''' Creates a new account for the stored guest and appends its id to arrKontoID. The List,
    ''' SaldoTotal and Umsatz are left as they are.
    ''' </summary>
    Friend Function AddNew() As Integer

        Dim neueKontonr As Integer = Blog.Buchung.KontoNeu(mGastID)
        ' Uses the array length instead of Counter, because the constructor's loop has changed
        ' Counter.
        Counter = If(arrKontoID Is Nothing, 0, arrKontoID.Length)
        ReDim Preserve arrKontoID(Counter)
        arrKontoID(Counter) = neueKontonr
        KontenVorhanden = True
        Return neueKontonr

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Throws for an index outside the list, as the List.Item property of the CollectionBase does.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsKonto
        Get
            Return DirectCast(Me.List.Item(Index), ClsKonto)
        End Get
    End Property

    Friend ReadOnly Property SaldoTotal() As Decimal
        Get
            Return mSaldoTotal
        End Get
    End Property

    Friend ReadOnly Property Umsatz() As Decimal
        Get
            Return mUmsatz
        End Get
    End Property

#End Region

End Class
