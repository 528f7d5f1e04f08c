''' <summary>
''' Computes, for each room category that has a web reservation code, how many rooms to release
''' online on each day between VonDatum and BisDatum, then posts the changed days as an
''' OTA_HotelInvCountNotifRQ. GO reads the categories and builds one clsWebTransDay per category and
''' day from ClsFreeRooms. It hashes each day's content and compares the hash with the state saved
''' in NordanexTrans.dat to flag changes. Save must follow GO, since mTrans is created there; it
''' groups the changed days into cTimespans, builds the XML, posts it and saves the new state only
''' when the post reports no error. MeldeTexte must supply the status texts beforehand, because GO,
''' SammelDaten and Save index mTexte, and progress is reported through Action and ActionNew.
''' </summary>
Public Class clsWebRessourcen
    ''' <summary>
    ''' Taken from pp.CID when the instance is created; category keys are built as this value
    ''' followed by the category name.
    ''' </summary>
    Private mCid As String = pp.CID
    Private mKatArry As ArrayList
    Private mHotelID As String
    Private mVon, mBis As Date
    Private mAnzKat As Integer
    Private mTrans As clsWebTransDays
    Private mTransOld As clsWebTransDays
    ''' <summary>
    ''' True only when GO loaded a previous state; otherwise every day keeps Changed = True and is
    ''' sent.
    ''' </summary>
    Private OldDateVorhanden As Boolean = False
    Private mMitPreise As Boolean = False
    Public Event Action(ByVal Value As Integer)
    Public Event ActionNew(ByVal Text As String, ByVal MaxValue As Integer)
    ''' <summary>
    ''' Status texts are read at indices 0, 2, 4, 5 and 6; MeldeTexte replaces the whole array.
    ''' </summary>
    Private mTexte(10) As String
    ''' <summary>
    ''' Three pieces of the request body, filled by ErzeugeGruppen and its helpers and concatenated
    ''' in this order.
    ''' </summary>
    Private Identifikation As String = ""
    Private GruppenString As String = ""
    Private SchlussString As String = ""
    Protected Class Katlist
        Friend katID As Integer
        Friend anzahl As Integer
    End Class
    ''' <summary>
    ''' Holds one qualifying category row as read by GetAllKategorys.
    ''' </summary>
    Protected Class cKategorie
        Private mKategorie As String = ""
        Private mBelegung As Integer = 0
        Private mWebresKennung As String = ""
        Private mWebresProzent As Boolean = False
        Private mWebresAnzahl As Integer = 0
        Private mInternetZimmerpreis As Decimal = 0D
        Public Property InternetZimmerpreis() As Decimal
            Get
                Return mInternetZimmerpreis

            End Get
            Set(ByVal Wert As Decimal)
                mInternetZimmerpreis = Wert
            End Set

        End Property
        Public Property WebresAnzahl() As Integer
            Get
                Return mWebresAnzahl
            End Get
            Set(ByVal Wert As Integer)
                mWebresAnzahl = Wert
            End Set
        End Property
        Public Property WebresProzent() As Boolean
            Get
                Return mWebresProzent
            End Get
            Set(ByVal Wert As Boolean)
                mWebresProzent = Wert
            End Set
        End Property
        Public Property WebresKennung() As String
            Get
                Return mWebresKennung
            End Get
            Set(ByVal Wert As String)
                mWebresKennung = Wert
            End Set
        End Property
        Public Property Kategorie() As String
            Get
                Return mKategorie

            End Get
            Set(ByVal value As String)
                mKategorie = value
            End Set

        End Property
        Public Property Belegung() As Integer
            Get
                Return mBelegung

            End Get
            Set(ByVal value As Integer)
                mBelegung = value
            End Set

        End Property
    End Class
    ''' <summary>
    ''' The default window runs from the working date to the same day one month later. DateAdd
    ''' clamps to the month end, so the 31st maps to the last day of a shorter next month.
    ''' </summary>
    Sub New()
        mVon = StartModulNordanex.pp.Arbeitsdatum
        mBis = DateAdd(DateInterval.Month, 1, StartModulNordanex.pp.Arbeitsdatum)
    End Sub
    Sub New(ByVal VonDatum As Date, ByVal BisDatum As Date)
        mVon = VonDatum
        mBis = BisDatum
    End Sub
    ''' <summary>
    ''' Starts a fresh mTrans on each run. The previous state is loaded if the file exists; when
    ''' LoadState yields Nothing, the comparison is skipped. Returns the text from SammelDaten,
    ''' which is empty unless no category qualified.
    ''' </summary>
    Friend Function GO() As String
        OldDateVorhanden = False
        Dim Ret As String = ""
        RaiseEvent ActionNew(mTexte(0), 1)
        mTrans = New clsWebTransDays
        Dim F As String = pp.Path & "NordanexTrans.dat"
        If IO.File.Exists(F) Then
            mTransOld = clsWebTransDays.LoadState(F)
            If Not mTransOld Is Nothing Then
                OldDateVorhanden = True
            End If
        End If
        Ret = SammelDaten()

        Return Ret
    End Function
    Public Sub MeldeTexte(ByVal Texte() As String)
        mTexte = Texte

    End Sub
    Public Property MitPreise() As Boolean
        Get
            Return mMitPreise
        End Get
        Set(ByVal Wert As Boolean)
            mMitPreise = Wert
        End Set
    End Property
    Public Property HotelID() As String
        Get
            Return mHotelID
        End Get
        Set(ByVal Wert As String)
            mHotelID = Wert
        End Set
    End Property
    Public Property VonDatum() As Date
        Get
            Return mVon

        End Get
        Set(ByVal Wert As Date)
            mVon = Wert
        End Set

    End Property
    Public Property BisDatum() As Date
        Get
            Return mBis

        End Get
        Set(ByVal Wert As Date)
            mBis = Wert
        End Set

    End Property
    Public ReadOnly Property Trans() As clsWebTransDays
        Get
            Return mTrans
        End Get
    End Property
    ''' <summary>
    ''' Reads only categories that are not marked Sondernutzen, belong to this CID and have a
    ''' WebresKennung greater than the empty string. The category ID loses its first two characters;
    ''' GetTagesPreis later puts mCid in front of it again.
    ''' </summary>
    Private Sub GetAllKategorys()
        mKatArry = New ArrayList
        Dim KatL As cKategorie
        Dim mySql As String
        Dim RR As OleDb.OleDbDataReader
        mySql = "SELECT Categorys_ID, Betten, WebresKennung, WebresProzent, WebresAnzahl, InternetZimmerpreis FROM Categorys WHERE Sondernutzen ={!} AND CID={$} AND WebresKennung > '';"
        mySql = pp.ConDB.ImplantSQL(mySql, False, mCid)
        RR = pp.ConDB.ReaderRead(mySql)
        While (RR.Read())
            KatL = New cKategorie
            With KatL
                .Kategorie = pp.ConDB.GetString(0, RR).Substring(2)
                .Belegung = pp.ConDB.GetInt(1, RR)
                .WebresKennung = pp.ConDB.GetString(2, RR)
                .WebresProzent = pp.ConDB.GetBool(3, RR)
                .WebresAnzahl = pp.ConDB.GetInt(4, RR)
                .InternetZimmerpreis = pp.ConDB.GetDec(5, RR)
            End With
            mKatArry.Add(KatL)
        End While
        ' The reader is closed once all rows are copied into mKatArry, and mAnzKat then bounds the
        ' loop in SammelDaten.
        pp.ConDB.ReaderClos(RR)
        mAnzKat = mKatArry.Count()
    End Sub
    Private Function SammelDaten() As String
        GetAllKategorys()
        Dim KatL As cKategorie
        Dim AnzRes As Integer = 0
        Dim Kat As String
        Dim StrB As System.Text.StringBuilder
        Dim Bel As Integer
        Dim Ret As String = ""
        Dim WebResKat As String
        Dim WebresAnz As Integer
        Dim WebResPro As Boolean
        ' Without a qualifying category, nothing is built, mTrans stays empty and mTexte(4) is
        ' returned as the message.
        If mAnzKat < 1 Then
            Return mTexte(4)
        End If
        Kat = ""
        Bel = 0
        WebResKat = ""
        AnzRes = 0
        Dim LdV As Integer = 0
        Dim Trans As clsWebTransDay
        Dim Apartments As ClsFreeRooms
        Dim FreeRoom As ClsFreeRoom
        ' LdV starts at 0, so the loop covers indices 0 to mAnzKat - 1.
        For LdV = LdV To mAnzKat - 1
            KatL = CType(mKatArry(LdV), cKategorie)
            Kat = KatL.Kategorie
            Bel = KatL.Belegung
            WebResKat = KatL.WebresKennung
            WebResPro = KatL.WebresProzent
            WebresAnz = KatL.WebresAnzahl
            Apartments = New ClsFreeRooms(mVon, mBis, Kat)
            ' Announces each category with its number of free-room entries as the maximum; Action
            ' then reports every tenth entry.
            RaiseEvent ActionNew(mTexte(5) & " " & Kat, Apartments.Count)
            AnzRes = 0
            For Each FreeRoom In Apartments
                AnzRes += 1
                If AnzRes Mod 10 = 0 Then
                    RaiseEvent Action(AnzRes)
                End If
                Trans = mTrans.AddNew
                With Trans
                    .Datum = FreeRoom.Datum
                    .Kategorie = Kat
                    .WebResKat = WebResKat
                    .Belegung = Bel
                    Dim tmp As Integer = 0
                    ' Percentage mode releases that share of the free rooms, rounded by CInt to
                    ' the nearest even number on ties: 7 free at 30 gives 2.1, so 2, and 5 free at
                    ' 50 gives 2.5, so 2. Otherwise WebresAnz acts as a cap: with 5, three free
                    ' rooms release 3 and eight release 5. Percentage mode with WebresAnz 0 falls
                    ' to the cap branch and releases 0.
                    If WebResPro And WebresAnz > 0 Then
                        tmp = CInt(FreeRoom.FreieZimmer * WebresAnz / 100)
                    Else
                        If WebresAnz >= FreeRoom.FreieZimmer Then
                            tmp = FreeRoom.FreieZimmer
                        Else
                            tmp = WebresAnz
                        End If
                    End If
                    .FreigegebeneZimmer = tmp
                    ' A non-zero InternetZimmerpreis is used as the price for every day; only a
                    ' zero value triggers the per-day calculation in GetTagesPreis. Without
                    ' MitPreise the price is 0.
                    If mMitPreise Then
                        If Not KatL.InternetZimmerpreis = 0D Then
                            .Preis1 = KatL.InternetZimmerpreis
                        Else
                            .Preis1 = GetTagesPreis(FreeRoom.Datum, Kat)
                        End If
                    Else
                        .Preis1 = 0D
                    End If

                    ' The hash covers category, code, beds, released rooms and price but not the
                    ' date, which IsChanged receives separately. A change in any of these values
                    ' between runs changes the hashed string.
                    StrB = New System.Text.StringBuilder
                    StrB.Append(.Kategorie)
                    StrB.Append(.WebResKat)
                    StrB.Append(.Belegung)
                    StrB.Append(.FreigegebeneZimmer)
                    StrB.Append(.Preis1)
                    .HashCode = StrB.ToString.GetHashCode
                    ' Every new day starts as changed; the comparison below clears the flag for
                    ' days the saved state reports as unchanged.
                    .Changed = True
                End With
            Next
        Next
        If OldDateVorhanden Then
            Dim ActTrans As clsWebTransDay
            AnzRes = 0
            RaiseEvent ActionNew(mTexte(6), mTrans.Count)

            For Each ActTrans In mTrans
                AnzRes += 1
                If AnzRes Mod 10 = 0 Then
                    RaiseEvent Action(AnzRes)
                End If
                ' A day is marked unchanged only when IsChanged on the saved state returns False
                ' for the same date, category and hash.
                If mTransOld.IsChanged(ActTrans.Datum, ActTrans.Kategorie, ActTrans.HashCode) Then
                    ActTrans.Changed = True
                Else
                    ActTrans.Changed = False
                End If
            Next
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Computes the price of one night for one category. The Betten value picks the column set:
    ''' Betten 2 reads ALeistung2, BLeistung2 and CLeistung2. Each code longer than two characters
    ''' loses its first two characters and is priced by clsWebPreisfindung from Datum to the next
    ''' day, and the Schnittpreis results are summed. With no category row, or only codes of two
    ''' characters or fewer, the result is 0.
    ''' </summary>
    Private Function GetTagesPreis(ByVal Datum As Date, ByVal Kategorie As String) As Decimal
        Dim KeyWo As String = "1"
        Dim Abdatum As Date
        Dim LeistungWert As String
        Dim LeiA As String = ""
        Dim LeiB As String = ""
        Dim LeiC As String = ""
        Dim AnzBelegungen As Integer
        Dim RR As OleDb.OleDbDataReader
        Dim PreisGes As Decimal = 0D
        Abdatum = DateAdd(DateInterval.Day, 1, Datum)

        Dim SQL As String = "SELECT ALeistung1, ALeistung2, ALeistung3,ALeistung4,  BLeistung1, BLeistung2, BLeistung3, BLeistung4,  CLeistung1, CLeistung2, CLeistung3, CLeistung4, Betten FROM Categorys WHERE Categorys_ID = {$};"
        AnzBelegungen = 0
        SQL = pp.ConDB.ImplantSQL(SQL, mCid & Kategorie)
        RR = pp.ConDB.ReaderRead(SQL)
        While (RR.Read())
            AnzBelegungen = pp.ConDB.GetInt("Betten", RR)
            KeyWo = AnzBelegungen.ToString
            LeistungWert = pp.ConDB.GetString("ALeistung" & KeyWo, RR)
            If LeistungWert.Length > 2 Then
                LeiA = LeistungWert.Substring(2)
            End If
            LeistungWert = pp.ConDB.GetString("BLeistung" & KeyWo, RR)
            If LeistungWert.Length > 2 Then
                LeiB = LeistungWert.Substring(2)
            End If
            LeistungWert = pp.ConDB.GetString("CLeistung" & KeyWo, RR)
            If LeistungWert.Length > 2 Then
                LeiC = LeistungWert.Substring(2)
            End If
        End While
        pp.ConDB.ReaderClos(RR)
        If Not Fl.IsLeerStr(LeiA) Then
            Dim PF As New clsWebPreisfindung(Datum, Abdatum, LeiA, "", Kategorie, AnzBelegungen)
            PreisGes += PF.Schnittpreis
        End If
        If Not Fl.IsLeerStr(LeiB) Then
            Dim PF As New clsWebPreisfindung(Datum, Abdatum, LeiB, "", Kategorie, AnzBelegungen)
            PreisGes += PF.Schnittpreis
        End If
        If Not Fl.IsLeerStr(LeiC) Then
            Dim PF As New clsWebPreisfindung(Datum, Abdatum, LeiC, "", Kategorie, AnzBelegungen)
            PreisGes += PF.Schnittpreis
        End If
        Return PreisGes
    End Function
    ''' <summary>
    ''' Returns the error text from ErzeugeGruppen, or "" on success or when no day changed. The
    ''' state file is rewritten only on "", so after a failed post the next GO still compares
    ''' against the last saved state and sends those days again.
    ''' </summary>
    Friend Function Save() As String
        Dim Ret As String
        Dim ok As Boolean
        Dim LdMx As String
        Dim F As String
        RaiseEvent ActionNew("Daten senden", 1)
        Ret = ""
        ok = False
        LdMx = ""
        Ret = ErzeugeGruppen()
        If Ret = "" Then
            RaiseEvent ActionNew(mTexte(2), 1)
            ok = True
        Else
            ok = False
        End If
        If ok Then
            F = pp.Path & "NordanexTrans.dat"
            mTrans.SaveState(F)
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Walks mTrans in its stored order and feeds each changed day to the spans with its code,
    ''' date, rooms and price. The last span is closed after the loop. Nothing is posted when no
    ''' span results, and Ret stays "". After a successful post, each span is written to the work
    ''' log.
    ''' </summary>
    Private Function ErzeugeGruppen() As String
        Dim Ret As String = ""
        Dim Timespans As cTimespans
        Timespans = New cTimespans
        Dim Trans As clsWebTransDay
        Dim T As cTimespan
        Dim ProtokollText As String
        For Each Trans In mTrans
            If Trans.Changed Then
                Timespans.Eintragen(Trans.WebResKat, Trans.Datum, Trans.FreigegebeneZimmer, Trans.Preis1, -1)
            Else
                ' An unchanged day closes the running span, so a span holds consecutive days only.
                Timespans.Abschluss()
            End If
        Next
        Timespans.Abschluss()
        If Timespans.Count > 0 Then
            ' The body is the identification header, then one Inventory element per span, then
            ' closing tags that end both Inventories and the root element opened by
            ' MachIdentifikationsString.
            MachIdentifikationsString()
            GruppenString = "<Inventories>"
            For Each T In Timespans
                MachZimmerGruppenString(T)
            Next
            SchlussString = "</Inventories> </OTA_HotelInvCountNotifRQ>"
            Ret = SendeRoomsTimeSpan(Identifikation & GruppenString & SchlussString)
            If Ret = "" Then
                For Each T In Timespans
                    ProtokollText = "Daten übertragen " & T.From.ToShortDateString & "/" & T.Until.ToShortDateString & "Anz: " & T.Available.ToString & " Preis: " & T.Price.ToString
                    Fl.SchreibArbeitsProtokoll(ProtokollText, 0, "")

                Next


            End If

        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Appends one Inventory element for a span. End is the day after Until, so a span from the 3rd
    ''' to the 5th is sent with End on the 6th. The span ID becomes InvCode and Available becomes
    ''' the count, both inserted as they are between double quotes; the price is not part of this
    ''' element.
    ''' </summary>
    Private Sub MachZimmerGruppenString(ByVal T As cTimespan)
        Dim Resis As String = """" & T.Available.ToString & """"
        Dim Katkey As String = """" & T.ID.ToString & """"
        Dim StrB As System.Text.StringBuilder
        StrB = New System.Text.StringBuilder
        With StrB
            .Append("<Inventory>")

            .Append("<StatusApplicationControl Start=")
            .Append(GetXMLDate(T.From))
            .Append(" ")
            .Append("End=")
            .Append(GetXMLDate(T.Until.AddDays(1)))
            .Append(" ")
            .Append("InvCode=")
            .Append(Katkey)
            .Append(" ")
            .Append("IsRoom=")
            .Append("""1""")
            .Append("/>")
            .Append(vbCrLf)
            .Append("<InvCounts>")
            .Append("<InvCount CountType=")
            .Append("""2""")
            .Append(" ")
            .Append("Count=")
            .Append(Resis)
            .Append("/>")
            .Append(vbCrLf)
            .Append("</InvCounts> </Inventory> ")
            .Append(vbCrLf)
        End With
        GruppenString = GruppenString & StrB.ToString
    End Sub
    ''' <summary>
    ''' Builds the XML declaration, the opening root element with the timestamp from GetTimeStamp,
    ''' and the POS block. The requestor ID comes from cConfig.HotelID, not from this class's
    ''' HotelID property.
    ''' </summary>
    Private Sub MachIdentifikationsString()
        Identifikation = ""
        Dim HotelID As String = """" & StartModulNordanex.cConfig.HotelID & """"
        Dim StrB As System.Text.StringBuilder
        StrB = New System.Text.StringBuilder
        With StrB
            .Append("<?xml version=")
            .Append("""1.0""")
            .Append(" ")
            .Append("encoding=")
            .Append("""UTF-8""")
            .Append(" ")
            .Append("?> ")
            .Append(vbCrLf)
            .Append("<OTA_HotelInvCountNotifRQ xmlns=")
            .Append("""http://www.opentravel.org/OTA/2003/05""")
            .Append(" ")
            .Append("TimeStamp=")
            .Append(GetTimeStamp)
            .Append(" ")
            .Append("Target=")
            .Append("""Production""")
            .Append(" ")
            .Append("Version=")
            .Append("""3.0""")
            .Append(" ")
            .Append("PrimaryLangID=")
            .Append("""de""")
            .Append(">")
            .Append(vbCrLf)
            .Append("<POS> ")
            .Append("<Source AgentSine=")
            .Append(NordanexParamAgentSine)
            .Append(" ")
            .Append("AgentDutyCode=")
            .Append(NordanexParamAgentDutyCode)
            .Append(">")
            .Append(vbCrLf)
            .Append("<RequestorID Type=")
            .Append("""10""")
            .Append(" ")
            .Append("ID=")
            .Append(HotelID)
            .Append(" ")
            .Append("ID_Context=")
            .Append("""CLTZ""")
            .Append(" ")
            .Append("/>")
            .Append("<BookingChannel Type=")
            .Append("""4""")
            .Append("/>")
            .Append("</Source>")
            .Append("</POS>")

        End With
        Identifikation = StrB.ToString


    End Sub
    ''' <summary>
    ''' Posts X as the form field otaRQ, UTF-8 encoded, with a 60-second timeout, and ContentLength
    ''' is the encoded byte count. Returns "" when the response is empty or has no &lt;Errors&gt;
    ''' tag after its first character. Otherwise it returns a message followed by the text from that
    ''' tag on. Any exception, including one that GetResponse throws for an error status, returns
    ''' its message, so Save treats every non-empty result as failure.
    ''' </summary>
    Private Function SendeRoomsTimeSpan(ByVal X As String) As String
        Dim t As Boolean = False
        Dim ret As String = ""
        Dim Res As String = ""
        Dim request As System.Net.WebRequest = Nothing
        Dim response As System.Net.WebResponse = Nothing
        Try
            Dim postData As String = "otaRQ=" & X
            Dim enc As New System.Text.UTF8Encoding
            Dim byteData As Byte() = enc.GetBytes(postData)
            request = System.Net.WebRequest.Create(My.Settings.NordanexServiceURL)
            request.Timeout = 60000
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = byteData.Length
            Dim newStream As System.IO.Stream = request.GetRequestStream()
            newStream.Write(byteData, 0, byteData.Length)
            newStream.Close()
            response = request.GetResponse()
            Dim sr As New System.IO.StreamReader(response.GetResponseStream())
            Res = sr.ReadToEnd
            sr.Close()
            If Not request Is Nothing Then newStream.Close() ' the request stream itself: Mono refuses GetRequestStream once the request is sent
            If Not response Is Nothing Then
                response.GetResponseStream.Close()
            End If
            If Not Res = "" Then
                Dim ind As Integer = Res.IndexOf("<Errors>")
                If ind > 0 Then
                    ret = "Fehler bei der Übertragung der Ressourcen" & vbCrLf & _
                    Res.Substring(ind)
                Else
                    ret = ""
                End If
            End If
        Catch ex As Exception
            ret = ex.Message
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Formats the date as year-month-day with two-digit month and day, wrapped in double quotes
    ''' for direct use as an attribute value; month 3 and day 7 become 03 and 07. Built from
    ''' numbers, the result does not depend on the culture.
    ''' </summary>
    Private Function GetXMLDate(ByVal d As Date) As String
        Dim StrB As New System.Text.StringBuilder
        With StrB
            .Append("""")
            .Append(d.Year.ToString)
            .Append("-")
            .Append(d.Month.ToString.PadLeft(2, "0"c))
            .Append("-")
            .Append(d.Day.ToString.PadLeft(2, "0"c))
            .Append("""")
        End With
        Return StrB.ToString
    End Function

End Class
