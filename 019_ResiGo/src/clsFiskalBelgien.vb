' Builds a SHA-1 fingerprint over a list of receipt lines. cFiskalBelgien holds one line.
' cFiskalBelgienCol is a CollectionBase of such lines, filled either by Add with a ready line or
' by setting its own Anzahl, Bezeichnung, Betrag and MwSt and then calling Insert, which copies
' those values into a new line. CreateHash walks the list in order and cleans each field with
' PruefeAufUngueltigeZeichen. It cuts or pads each field to a fixed width, joins everything into
' String4Hashcode and stores the SHA-1 hex of that string in Hashcode. Delete clears the lines and
' both strings so the next receipt starts from nothing.
Imports System
Imports System.Text
Imports System.Security.Cryptography

' Eine Sammlungsklasse implementiert normalerweise die IEnumerable-Schnittstelle,
' sodass die Klasse unter Verwendung des For...Each-Verfahrens iteriert werden kann.
''' <summary>
''' One receipt line. CreateHash reads every property of it, and reads BillNr only while the hash
''' input is still empty.
''' </summary>
Public Class cFiskalBelgien
    ''' <summary>
    ''' Single, so CreateHash formats it with the current culture before the separator is stripped;
    ''' 2.5 and 25 therefore give the same hash text.
    ''' </summary>
    Private mAnzahl As Single = 0
    Private mBezeichnung As String = ""
    Private mBetrag As Decimal = 0
    Private mMwSt As String = ""
    ''' <summary>
    ''' Defaults to empty, and Insert never sets it, so only lines passed to Add can carry a bill
    ''' number.
    ''' </summary>
    Private mBillNr As String = ""


    Public Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal value As String)
            mBillNr = value
        End Set
    End Property


    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property


    Public Property Betrag() As Decimal
        Get
            Return mBetrag
        End Get
        Set(ByVal Value As Decimal)
            mBetrag = Value
        End Set
    End Property

    Public Property MwSt() As String
        Get
            Return mMwSt
        End Get
        Set(ByVal Value As String)
            mMwSt = Value
        End Set
    End Property



End Class

''' <summary>
''' The staging fields below mirror cFiskalBelgien and are input for Insert only; Insert does not
''' reset them, so two Insert calls without new values add two equal lines.
''' </summary>
Public Class cFiskalBelgienCol
    Inherits CollectionBase

    Private mAnzahl As Single = 0
    Private mBezeichnung As String = ""
    Private mBetrag As Decimal = 0
    Private mMwSt As String = ""
    ''' <summary>
    ''' Holds the last joined hash input; CreateHash empties it at its start and Delete empties it
    ''' too.
    ''' </summary>
    Private mString4Hashcode As String = ""
    Private mHashcode As String = ""

    '########################################################################

    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property


    Public Property Betrag() As Decimal
        Get
            Return mBetrag
        End Get
        Set(ByVal Value As Decimal)
            mBetrag = Value
        End Set
    End Property

    Public Property MwSt() As String
        Get
            Return mMwSt
        End Get
        Set(ByVal Value As String)
            mMwSt = Value
        End Set
    End Property

    Public Property String4Hashcode() As String
        Get
            Return mString4Hashcode
        End Get
        Set(ByVal Value As String)
            mString4Hashcode = Value
        End Set
    End Property


    ''' <summary>
    ''' Uppercase hex SHA-1 of String4Hashcode, 40 characters; it is not recomputed when lines are
    ''' added, so callers must run CreateHash after the last Add or Insert.
    ''' </summary>
    Public Property Hashcode() As String
        Get
            Return mHashcode
        End Get
        Set(ByVal Value As String)
            mHashcode = Value
        End Set
    End Property


    '########################################################################
    ' Neuer Konstruktor
    Public Sub New()
        Me.List.Clear()
        mString4Hashcode = ""
        mHashcode = ""
    End Sub


    ''' <summary>
    ''' Friend, so only code in the same assembly can append ready-made lines, which is the only way
    ''' a BillNr reaches the list.
    ''' </summary>
    Friend Sub Add(ByVal value As cFiskalBelgien)
        Me.List.Add(value)
    End Sub

    ''' <summary>
    ''' Clears the lines and both hash strings but keeps the staging values Anzahl, Bezeichnung,
    ''' Betrag and MwSt.
    ''' </summary>
    Public Sub Delete()
        Me.List.Clear()
        mString4Hashcode = ""
        mHashcode = ""
    End Sub


    ''' <summary>
    ''' Copies the four staged values into a fresh line; the new line's BillNr keeps its empty
    ''' default.
    ''' </summary>
    Public Sub Insert()
        Dim FiskalBel As New cFiskalBelgien


        FiskalBel.Anzahl = mAnzahl
        FiskalBel.Bezeichnung = mBezeichnung
        FiskalBel.Betrag = mBetrag
        FiskalBel.MwSt = MwSt

        Me.List.Add(FiskalBel)


    End Sub

    ' Die Prozedur Create_Hash kumuliert alle Einträge hintereinander wenn ein Hashcode erzeugt
    ' werden soll.
    Public Sub CreateHash()
        Dim myIt As System.Collections.IEnumerator
        Dim Ele4Hash As String
        Dim FiskEle As cFiskalBelgien

        'String siehe BMF Spezifikation S. 81
        mString4Hashcode = ""
        ' There is no Catch, so an exception leaves the method before the hash step; Hashcode then
        ' keeps its old value while String4Hashcode is already empty or partial.
        Try
            myIt = Me.List.GetEnumerator
            ' Lines are hashed in list order, so reordering them changes the hash; an empty list
            ' leaves the input as "" and still gets hashed below.
            While myIt.MoveNext
                ' Current is an Object and is converted implicitly here, so every list entry must
                ' be a cFiskalBelgien.
                FiskEle = myIt.Current
                Ele4Hash = ""

                ' After the first line the string always holds at least 4 + 20 + 8 + 1 = 33
                ' characters, so only the first line's BillNr is used and it leads the whole
                ' input.
                If mString4Hashcode = "" Then
                    Ele4Hash = FiskEle.BillNr
                    Ele4Hash = PruefeAufUngueltigeZeichen(Ele4Hash)
                    mString4Hashcode += Ele4Hash
                End If
                ' Example: 2.5 gives "2.5" or "2,5", which cleans to "25" and pads to "0025";
                ' 12345 keeps its right-hand four, "2345".
                Ele4Hash = FiskEle.Anzahl.ToString
                Ele4Hash = PruefeAufUngueltigeZeichen(Ele4Hash)
                If Ele4Hash.Length > 4 Then
                    Ele4Hash = Ele4Hash.Substring(Ele4Hash.Length - 4, 4)
                Else
                    Ele4Hash = Ele4Hash.PadLeft(4, "0"c)
                End If
                mString4Hashcode += Ele4Hash

                ' Example: "Cola Zero 0,5l" becomes "COLAZERO05L" (11 characters) plus 9 trailing
                ' spaces; these spaces are added after cleaning and so stay in the input.
                Ele4Hash = PruefeAufUngueltigeZeichen(FiskEle.Bezeichnung)
                If Ele4Hash.Length > 20 Then
                    Ele4Hash = Ele4Hash.Substring(0, 20)
                Else
                    Ele4Hash = Ele4Hash.PadRight(20, " "c)
                End If
                mString4Hashcode += Ele4Hash

                ' Example: 12.5 formats to "12.50", cleans to "1250" and pads to "00001250"; -5
                ' gives "-5.00" and then "00000500", because the cleaning drops the sign.
                Ele4Hash = PruefeAufUngueltigeZeichen(Format(FiskEle.Betrag, "F"))
                If Ele4Hash.Length > 8 Then
                    Ele4Hash = Ele4Hash.Substring(Ele4Hash.Length - 8, 8)
                Else
                    Ele4Hash = Ele4Hash.PadLeft(8, "0"c)
                End If
                mString4Hashcode += Ele4Hash

                ' MwSt has no fixed width; an empty result becomes one space so the field still
                ' takes a position, and longer values lengthen the input.
                Ele4Hash = PruefeAufUngueltigeZeichen(FiskEle.MwSt)
                If Ele4Hash = "" Then
                    Ele4Hash = " "
                End If
                mString4Hashcode += Ele4Hash
            End While
        Finally
            'Das Objekt Enumerator-Objekt wird z. B. von einem Fehler unterbrochen
            If TypeOf myIt Is IDisposable Then
                CType(myIt, IDisposable).Dispose()
            End If
        End Try

        ' Runs only after the loop completes; the result replaces any earlier Hashcode.
        mHashcode = SHA1StringHash(mString4Hashcode)
    End Sub

    'Prüfe Value auf ungültige Zeichen
    Private Function PruefeAufUngueltigeZeichen(ByVal Value As String) As String
        ' Uppercasing and space removal run before the mapping, so the mapping sees upper-case
        ' input only. Any character still outside A-Z, 0-9 and _ afterwards is dropped, e.g. ".",
        ' "," or "-". Multi-letter replacements such as "OE" or "SS" pass the check because Asc
        ' reads only their first character.
        Dim sBu As New StringBuilder
        '*********************************************************************************************
        'Buchstaben A bis Z, Ziffern 0 bis 9 und Underscore sind erlaubt
        'Kleinbuchstabe wie 'a' werden  in Großbuchstaben gewandelt, Umlaute,
        '' Buchstaben aller anderer Alphabete der Welt werden eingedeutscht!
        '*********************************************************************************************
        Value = Value.ToUpper
        ' Spaces go before mapping, so "A B" becomes "AB"; empty input skips the loop below and
        ' returns "".
        Value = Value.Replace(" ", "")
        For i = 1 To Value.Length
            Dim Stelle As String = Value.Substring(i - 1, 1)
            ' Each listed character code is replaced by one ASCII letter, a digit or a two-letter
            ' group; any other character passes unchanged to the filter below.
            Select Case Stelle
                Case Chr(138)
                    Stelle = "S"
                Case Chr(140)
                    Stelle = "OE"
                Case Chr(142)
                    Stelle = "Z"
                Case Chr(159)
                    Stelle = "Y"
                Case Chr(170)
                    Stelle = "A"
                Case Chr(178)
                    Stelle = "2"
                Case Chr(179)
                    Stelle = "3"
                Case Chr(185)
                    Stelle = "1"
                Case Chr(186)
                    Stelle = "0"
                Case Chr(192)
                    Stelle = "A"
                Case Chr(193)
                    Stelle = "A"
                Case Chr(194)
                    Stelle = "A"
                Case Chr(195)
                    Stelle = "A"
                Case Chr(196)
                    Stelle = "A"
                Case Chr(197)
                    Stelle = "A"
                Case Chr(198)
                    Stelle = "AE"
                Case Chr(199)
                    Stelle = "C"
                Case Chr(200)
                    Stelle = "E"
                Case Chr(201)
                    Stelle = "E"
                Case Chr(202)
                    Stelle = "E"
                Case Chr(203)
                    Stelle = "E"
                Case Chr(204)
                    Stelle = "I"
                Case Chr(205)
                    Stelle = "I"
                Case Chr(206)
                    Stelle = "I"
                Case Chr(207)
                    Stelle = "I"
                Case Chr(208)
                    Stelle = "D"
                Case Chr(209)
                    Stelle = "N"
                Case Chr(210)
                    Stelle = "O"
                Case Chr(211)
                    Stelle = "O"
                Case Chr(212)
                    Stelle = "O"
                Case Chr(213)
                    Stelle = "O"
                Case Chr(214)
                    Stelle = "O"
                Case Chr(215)
                    Stelle = "X"
                Case Chr(216)
                    Stelle = "O"
                Case Chr(217)
                    Stelle = "U"
                Case Chr(218)
                    Stelle = "U"
                Case Chr(219)
                    Stelle = "U"
                Case Chr(220)
                    Stelle = "U"
                Case Chr(221)
                    Stelle = "Y"
                Case Chr(223)
                    Stelle = "SS"
            End Select
            ' In VB And binds tighter than Or, so the test reads as three ranges (digits, letters,
            ' underscore) joined by Or.
            If Not (Asc(Stelle) >= Asc("0") And Asc(Stelle) <= Asc("9") Or
                    Asc(Stelle) >= Asc("A") And Asc(Stelle) <= Asc("Z") Or
                     Asc(Stelle) = Asc("_")) Then
                Stelle = ""
            End If
            sBu.Append(Stelle)
        Next i
        ' The result holds only 0-9, A-Z and _, which keeps the hash input within ASCII apart from
        ' the padding spaces CreateHash adds.
        PruefeAufUngueltigeZeichen = sBu.ToString()
    End Function


    'Hashcode nach SHA-1
    Public Function SHA1StringHash(ByVal strString As String) As String

        Dim bytValue() As Byte
        Dim bytHash() As Byte
        Dim strReturn As String = ""
        Dim strTemp As String = ""

        ' By the time CreateHash calls this, the input is pure ASCII, so the byte count equals the
        ' character count.
        bytValue = System.Text.Encoding.ASCII.GetBytes(strString)
        Using SHA1Hash As New System.Security.Cryptography.SHA1CryptoServiceProvider
            bytHash = SHA1Hash.ComputeHash(bytValue)
        End Using

        For i = 0 To bytHash.Length - 1
            ' Hex drops leading zeros (10 gives "A"); the next line pads it to "0A", so each of
            ' the 20 bytes yields two characters and the result is 40 uppercase characters.
            strTemp = Hex(bytHash(i))

            If Len(strTemp) = 1 Then strTemp = "0" & strTemp
            strReturn = strReturn & strTemp
        Next

        Return strReturn

    End Function

End Class
