''' <summary>
''' Navigation targets, passed as the first argument to Navigationen, as with Nav.ZumDatum and
''' Nav.ZumZimmer in FrmBLP.
''' </summary>
Friend Enum Nav
    Tag
    Woche
    Monat
    FocusDatum
    Zimmer
    ZumDatum
    Heute
    ZimmerPlus
    ZimmerZahl
    ZumZimmer
    TagePlus
    TageZahl
End Enum
