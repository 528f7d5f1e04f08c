''' <summary>
''' Holds fixed text values as public module-level constants, so other code can use one shared
''' spelling of each: nine Tax_VorType values, eight of them starting with "AV", and three
''' Tax_ProType values, each ending in "-V1".
''' </summary>
Module mTSE_Typen
  Public Const Tax_VorType_Beleg = "Beleg"
  Public Const Tax_VorType_AVTransfer = "AVTransfer"
  Public Const Tax_VorType_AVBestellung = "AVBestellung"
  Public Const Tax_VorType_AVTraining = "AVTraining"
  Public Const Tax_VorType_AVBelegstorno = "AVBelegstorno"
  Public Const Tax_VorType_AVBelegabbruch = "AVBelegabbruch"
  Public Const Tax_VorType_AVSachbezug = "AVSachbezug"
  Public Const Tax_VorType_AVSonstige = "AVSonstige"
  Public Const Tax_VorType_AVRechnung = "AVRechnung"

  Public Const Tax_ProType_Kassenbeleg = "Kassenbeleg-V1"
  Public Const Tax_ProType_Bestellung = "Bestellung-V1"
  Public Const Tax_ProType_SonstigerVorgang = "SonstigerVorgang-V1"
End Module
