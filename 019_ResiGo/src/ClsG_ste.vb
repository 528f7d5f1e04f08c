''' <summary>
''' Data record for one guest as GetBPLGuests fills it from a Guests row. KurznameBesteller,
''' TelefoFirma and SaldoFirma come instead from the reservation's GastArt 1 record, and
''' ReservierungsNr lacks the first two characters of the stored number.
''' </summary>
Public Class ClsGäste
    Public GasiID As Integer
    Public Kurzname As String = ""
    Public Abgereist As Boolean = False
    Public Eingecheckt As Boolean = False
    Public Anreise As Date

    Public Abreise As Date
    Public Verankert As Boolean = False
    Public Optionsdatum As Date
    Public Infozeile As String = ""
    Public ReservierungsNr As String = ""
    Public Bemerkung As String = ""
    Public GastArt As Integer = 0
    Public Geburtsdatum As Date
    Public Telefon As String = ""
    Public AnkunftZeit As String = ""
    Public Saldo As New Decimal
    Public KurznameBesteller As String = ""
    Public TelefoFirma As String = ""
    Public SaldoFirma As New Decimal
    Public Geburtstag As Boolean = False
    Public Rahmenfarbe As Integer = 0
    Public Schnittpreis As New Decimal

End Class
