''' <summary>
''' Holds, as plain fields with no logic, one Vermittler's address and its revenue, share,
''' per-night, room and person figures.
''' </summary>
Class ClsVermittlerGesamtUmsatz

    Friend Vermittler As String
    Friend Adresse As String

    Friend UmsatzTotal As Decimal
    Friend UmsatzLogis As Decimal
    Friend UmsatzSonst As Decimal
    Friend AnteilProzentTotal As Single
    Friend AnteilProzentLogis As Single
    Friend Naechte As Integer
    Friend AnteilTotalJeNacht As Decimal
    Friend AnteilLogisJeNacht As Decimal
    Friend AnzahlZimmer As Integer
    Friend AnzahlPersonen As Integer

End Class
