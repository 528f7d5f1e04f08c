''' <summary>
''' Art eines Druckbereichs, von oben nach unten. Seite 1: UmschlagFormular bis Footer (0-4),
''' Folgeseiten: Folgeseite, Filler, Faltlinie (10, 11, 13). ResiGo liest dieselben Werte als
''' drBereichsTypen (Kopf1 ... Fuss1, Kopf2, MitteKopf2, Fuss2).
''' </summary>
Public Enum BereichsTypen
    UmschlagFormular = 0
    Empfaenger = 1
    DatenBlock = 2
    Positionen = 3
    Footer = 4
    Folgeseite = 10
    Filler = 11
    Faltlinie = 13
End Enum
