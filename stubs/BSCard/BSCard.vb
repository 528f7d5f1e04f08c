' Stand-in for the card terminal library Terminal.BSCard (a payment device, not to be had here).
' It plays a terminal that refuses every card payment and credit ("Karte abgelehnt") unless a
' test's own call sets Annehmen; each payment, credit and cancellation it takes gets the next
' receipt number and goes into the terminal's journal for this run; a cancellation needs the
' receipt of a payment with that amount. returnwerte holds the answer of the last call as
' "code@text@receipt@amount" (code 0 done, -1 refused). Only the members the callers use.
Namespace Terminal

    Public Class BSCard

        Private Class Buchung
            Public BelegNr As Integer
            Public Art As String
            Public Betrag As Integer
            Public Zeit As Date
            Public Storniert As Boolean
        End Class

        Private Shared ReadOnly sJournal As New List(Of Buchung)

        ''' <summary>Set only by a test: the terminal then takes card payments.</summary>
        Public Shared Property Annehmen As Boolean

        Private mReturnwerte As String = ""

        Public ReadOnly Property returnwerte As String
            Get
                Return mReturnwerte
            End Get
        End Property

        Private Function Antwort(ok As Boolean, text As String, Optional b As Buchung = Nothing) As Boolean
            mReturnwerte = If(ok, "0", "-1") & "@" & text
            If b IsNot Nothing Then mReturnwerte &= "@" & b.BelegNr & "@" & b.Betrag
            Return ok
        End Function

        Private Function Neu(art As String, betrag As Integer) As Buchung
            Dim b As New Buchung With {.BelegNr = sJournal.Count + 1, .Art = art, .Betrag = betrag, .Zeit = Now}
            sJournal.Add(b)
            Return b
        End Function

        Public Function anmelden(ByRef iapsiz As Integer, ByRef iappar As String) As Boolean
            Return Antwort(True, "Anmeldung OK")
        End Function

        Public Function abmelden(ByRef iapsiz As Integer, ByRef iappar As String) As Boolean
            Return Antwort(True, "Abmeldung OK")
        End Function

        Public Function betrag(ByRef iapsiz As Integer, ByRef iappar As String, betragCent As Integer, druck As String) As Boolean
            If betragCent <= 0 Then Return Antwort(False, "Betrag ungültig")
            If Not Annehmen Then Return Antwort(False, "Karte abgelehnt")
            Return Antwort(True, "Zahlung erfolgt", Neu("Zahlung", betragCent))
        End Function

        Public Function gutschrift(ByRef iapsiz As Integer, ByRef iappar As String, betragCent As Integer, druck As String) As Boolean
            If betragCent <= 0 Then Return Antwort(False, "Betrag ungültig")
            If Not Annehmen Then Return Antwort(False, "Karte abgelehnt")
            Return Antwort(True, "Gutschrift erfolgt", Neu("Gutschrift", betragCent))
        End Function

        Public Function storno(ByRef iapsiz As Integer, ByRef iappar As String, betragCent As Integer, belegNr As Short, druck As String) As Boolean
            Dim z As Buchung = sJournal.Find(Function(x) x.BelegNr = belegNr AndAlso x.Art = "Zahlung")
            If z Is Nothing OrElse z.Storniert Then Return Antwort(False, "Beleg nicht gefunden")
            If z.Betrag <> betragCent Then Return Antwort(False, "Betrag stimmt nicht mit dem Beleg überein")
            z.Storniert = True
            Return Antwort(True, "Storno erfolgt", Neu("Storno", betragCent))
        End Function

        ''' <summary>The details of the last payment with this amount.</summary>
        Public Function betragdetails(ByRef btrag As Integer, ByRef iappar As String, betragCent As Integer, ByRef datum As String,
                                      ByRef pan As String, ByRef cc As String, ByRef bonnummer As String) As Boolean
            Dim z As Buchung = sJournal.FindLast(Function(x) x.Art = "Zahlung" AndAlso x.Betrag = betragCent)
            If z Is Nothing Then Return Antwort(False, "Keine Zahlung mit diesem Betrag")
            btrag = z.Betrag
            datum = z.Zeit.ToString("dd.MM.yyyy HH:mm")
            pan = ""
            cc = ""
            bonnummer = z.BelegNr.ToString()
            Return Antwort(True, "OK", z)
        End Function

    End Class

End Namespace
