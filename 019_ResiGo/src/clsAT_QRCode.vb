Imports ResiGo.modResiStart
''' <summary>
''' Builds the QR text for one receipt from the FISKAL settings and the given amounts, and writes it
''' as a bitmap. The fields are joined with no separator, unlike the underscore-joined text in
''' clsAT_Signatur.
''' </summary>
Public Class clsAT_QRCode
    '' Problem bei Sonderzeichen von in den Texten ( Ã„, Ã–, Ãœ )

#Region "Privat"

    Private eKassenID As String = ""
    Private eZertifikatSeriennummer As String = ""
    Private ePasswort As String = ""

    Private iSignatur As String
    Private mQRCodeDateiName As String = ""

#End Region

#Region "Public"
    Public Sub New(ByVal BillNr As String, ByVal BarsummenID As Integer, ByVal DatumZeit As DateTime, mwstnull As Decimal, MwStNormal As Decimal, MwStErm1 As Decimal, MwStErm2 As Decimal, MwStSonder As Decimal, AESTotalAktuell As String, LastSignatur As String, Signatur As String, StornoRext As String)

        ' Problem bei Umlauten wenn Sitespid als normale Bill gemacht wird keine Tabelle Fiskal InstanceID,CashBoxID,ZertifikatSeriennummer,Passwort

        Call EinstellungenLesen()

        Dim Pos2Sig As New System.Text.StringBuilder()

        Dim MwStSumme(4) As String                         '' 0 normal ,1 ermäßigt 1 , 2 ermäßigt 2, 3 = Null , 4 = Besonderer Steuersatz
        Dim DatumUhrzeit As String
        MwStSumme(0) = ConvertDecimal(MwStNormal)
        MwStSumme(1) = ConvertDecimal(MwStErm1)
        MwStSumme(2) = ConvertDecimal(MwStErm2)
        MwStSumme(3) = ConvertDecimal(mwstnull)
        MwStSumme(4) = ConvertDecimal(MwStSonder)
        ' The timestamp comes from the local clock at construction. It is zero-padded to a fixed
        ' yyyy-MM-ddTHH:mm:ss shape, with no fraction and no time zone.
        Dim Jetzt As DateTime = Now
        DatumUhrzeit = Jetzt.Year.ToString & "-" & Jetzt.Month.ToString.PadLeft(2, "0"c) & "-" & Jetzt.Day.ToString.PadLeft(2, "0"c)
        DatumUhrzeit &= "T" & Jetzt.Hour.ToString.PadLeft(2, "0"c) & ":" & Jetzt.Minute.ToString.PadLeft(2, "0"c) & ":" & Jetzt.Second.ToString.PadLeft(2, "0"c)

        ' The append order is the field order of the QR text, so moving a line changes every code
        ' produced.
        Pos2Sig.Append(eKassenID) ' ID der zur Signaturgenerierung herangezogenen Sicherheitseinrichtung
        Pos2Sig.Append(BarsummenID.ToString)
        Pos2Sig.Append(DatumUhrzeit)     'Vollständiges Datum und vollständige Uhrzeit des Belegausstellungszeitpunktes
        Pos2Sig.Append(MwStSumme(0))     'Betrag gesamt inkl. USt. USt Satz 20 % 
        Pos2Sig.Append(MwStSumme(1))     'Betrag gesamt inkl. USt. USt Satz 10 %
        Pos2Sig.Append(MwStSumme(2))     'Betrag gesamt inkl. USt. USt Satz 13 %
        Pos2Sig.Append(MwStSumme(3))     'Betrag gesamt inkl. USt. USt Satz 0%
        Pos2Sig.Append(MwStSumme(4))     'Betrag gesamt inkl. USt. USt Satz besonderer Steuersatz

        Pos2Sig.Append(AESTotalAktuell)  'Aktueller Wert des AES-256-ICM-Signaturzählers
        Pos2Sig.Append(eZertifikatSeriennummer) ' 'Zertifikatsseriennummer aus dem Verschlüsselungszertifikat in hexadezimaler Formatierung
        Pos2Sig.Append(LastSignatur)            ' Sig Vorgängerbeleg 

        Pos2Sig.Append(Signatur)
        ' UTF8Encoding.GetBytes emits no byte order mark, so this round trip returns the text
        ' unchanged, except that unpaired surrogates become U+FFFD.
        Dim QRCode As String = encode(Pos2Sig.ToString)

        mQRCodeDateiName = DruckQRCode(QRCode)

    End Sub
    Public ReadOnly Property QRCodeDateiName As String
        Get
            Return mQRCodeDateiName
        End Get
    End Property

#End Region

#Region "Privat"


    ''' <summary>
    ''' With several FISKAL rows the last one wins; with none, all three fields stay empty. Column 1
    ''' is not read, because the serial number field always receives the fixed marker text.
    ''' </summary>
    Private Sub EinstellungenLesen()
        Dim EinstellungSQL = "SELECT CASHBOXID,ZERTIFIKATSERIENNUMMER,PASSWORT FROM FISKAL"
        Dim RD As OleDb.OleDbDataReader = Con.ReaderRead(EinstellungSQL)
        Do While RD.Read
            eKassenID = Fl.GetString(0, RD)
            eZertifikatSeriennummer = "|*|ZertifikatID|*|"
            ePasswort = Fl.GetString(2, RD)
        Loop
        Con.ReaderClos(RD)
    End Sub

    Private Function ConvertDecimal(ByVal Value As Decimal) As String
        Dim dblFormat As String = "F"

        ' "F" gives two decimals in the current culture and no group separators, so only a decimal
        ' comma needs replacing. 12.5 becomes "12.50" under a German culture too.
        Return Value.ToString(dblFormat).Replace(",", ".")
    End Function
    Private Function DruckQRCode(ByVal QR As String) As String
#Region "QRCode Erstellen"

        Dim ms As New IO.MemoryStream()
        ' String.GetHashCode is not guaranteed to match between processes. Math.Abs throws
        ' OverflowException if the hash is Integer.MinValue, and two texts with the same hash
        ' write the same file.
        Dim DateiName As String = Math.Abs(QR.GetHashCode).ToString & ".bmp"

        Dim qrclass As New clsQRCodeCreate
        qrclass.NewText(QR, gbl_AppPfad & DateiName, 400)

        Return DateiName

#End Region

    End Function
#Region "Ozapft"

   
    Private Function ByteArrayToTextString(ByRef Barr As Byte()) As String
        Return System.Text.Encoding.Default.GetString(Barr)
    End Function

    Private Function encode(ByVal str As String) As String
        Dim utf8 As New System.Text.UTF8Encoding(True)
        Dim utfBytes As Byte() = utf8.GetBytes(str)
        Return utf8.GetString(utfBytes)
    End Function

    ''' <summary>
    ''' Keeps the aspect ratio: an 800 x 600 source at width 400 gives 400 x 300. The caller owns
    ''' the returned bitmap, and a source width of zero makes CDec throw.
    ''' </summary>
    Friend Function PicResizeByWidth(ByVal SourceImage As Image, ByVal NewWidth As Integer) As Bitmap
        ' Neue Höhe aus Mindestbreite errechnen
        Dim NewHeight As Integer = Convert.ToInt32(CDec(NewWidth / SourceImage.Width) * SourceImage.Height)

        'Rechteck für die neue skallierte Grafik definieren
        Dim NewSize As New Bitmap(NewWidth, NewHeight)

        ' Grafik Skallieren
        Using newG As Graphics = Graphics.FromImage(NewSize)
            newG.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            newG.DrawImage(SourceImage, New Rectangle(0, 0, NewWidth, NewHeight))
        End Using

        Return NewSize
    End Function

#End Region


#End Region
End Class
