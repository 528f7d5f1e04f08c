''' <summary>
''' Guest record kinds. Sperre is stored as 9, which GetBPLGuests loads together with Gast (0).
''' </summary>
Friend Enum Gastarten
    Gast
    Besteller
    Gruppe
    Passant
    Sperre = 9
End Enum
