''' <summary>
''' The editor's messages (table Message of the system database, shown by CMessage.Message): the
''' ones that ask return 1 for the first button (yes). [1] in a text is Variablele_1.
''' </summary>
Friend Enum MeldungsNummern
    Dokument_Löschen = 101
    DokumentenLade_Fehlgeschagen = 102
    Dokument_schließen = 103
    Bitte_geben_Sie_eine_Beschreibung_ein = 104
    Dokument_überschreiben = 105
    DokumentenSpeichern_Fehlgeschagen = 106
    Keine_Template_DatenGefunden = 107
End Enum
