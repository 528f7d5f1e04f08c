''' <summary>
''' Account kinds numbered 0 to 3, in the same order as the first four Gastarten values.
''' </summary>
Friend Enum KontoTypen
    Gast
    Besteller
    Gruppe
    Passant
End Enum
