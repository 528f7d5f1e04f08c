' Enumerations that the code uses and that no file declared (the values follow the uses: see each).

''' <summary>
''' Message numbers (table Message) that the code names. DruckError is message 146, the one that
''' FrmCrystalReports shows when a report cannot be printed.
''' </summary>
Friend Enum MessageEnum
    DruckError = 146
End Enum

''' <summary>
''' Message numbers of the first-start wizard: ERRORBESTAETIGEN asks to go on although no room was
''' entered (answer 1 = go on); its text is a row of the table Message.
''' </summary>
Friend Enum mld
    ERRORBESTAETIGEN = 242
End Enum

''' <summary>The button CMessage.Message returns: the first button is 1, the second 2.</summary>
Friend Enum MessageReturn
    YES = 1
    NO = 2
End Enum

''' <summary>Arrangement.Typ: 0 (the default of a new arrangement line) is the standard article.</summary>
Friend Enum EinzelArtikelTypen
    StandartArtikel = 0
End Enum

''' <summary>Buchungen.TSESTATE: 0 not yet sent to the signing unit, 1 sent.</summary>
Friend Enum eTSESend
    NotSend = 0
    Send = 1
End Enum

''' <summary>FussTexte.LayoutArt: 1 (the default of a new footer text) is a text for all layouts.</summary>
Friend Enum LayoutArten
    Alle = 1
End Enum
