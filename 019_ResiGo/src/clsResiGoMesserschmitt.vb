''' <summary>
''' The room key cards of the Messerschmitt door-lock interface: the cards issued per room with
''' their end of validity. Checkout makes a room's cards invalid. The interface is in use when this
''' object exists (Configuration.IsMesserschmitt).
''' </summary>
Friend Class clsResiGoMesserschmitt

    Private ReadOnly mKarten As New Dictionary(Of String, Date)
    Private ReadOnly mAnzahl As New Dictionary(Of String, Integer)

    ''' <summary>Issues Anzahl cards for the room, valid until the departure day; returns "" or the reason it failed.</summary>
    Friend Function KartenErstellen(ByVal Zimmer As String, ByVal GueltigBis As Date, ByVal Anzahl As Integer) As String
        If Fl.IsLeerStr(Zimmer) Then Return Mu.TransText("Kein Zimmer")
        If Anzahl < 1 Then Return Mu.TransText("Anzahl Karten")
        If GueltigBis < Cnf.Arbeitsdatum Then Return Mu.TransText("Abreise")
        mKarten(Zimmer) = GueltigBis
        mAnzahl(Zimmer) = Anzahl
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Schlüsselkarten") & " " & Zimmer & ": " & Anzahl.ToString, 0, "", 0)
        Return ""
    End Function

    Friend Function KartenGueltig(ByVal Zimmer As String) As Integer
        If mKarten.ContainsKey(Zimmer) AndAlso mKarten(Zimmer) >= Cnf.Arbeitsdatum Then Return mAnzahl(Zimmer)
        Return 0
    End Function

    Friend Sub Checkout(ByVal Zimmer As String)
        If mKarten.Remove(Zimmer) Then
            mAnzahl.Remove(Zimmer)
            Fl.SchreibArbeitsProtokoll(Mu.TransText("Schlüsselkarten gesperrt") & " " & Zimmer, 0, "", 0)
        End If
    End Sub
End Class
