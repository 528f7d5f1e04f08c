''' <summary>
''' Holds fixed string constants in two groups: nine Tax_VorType values and three Tax_ProType
''' values.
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

    ''' <summary>
    ''' Unlike the Tax_VorType constants, these three strings carry a "-V1" suffix as part of their
    ''' text.
    ''' </summary>
    Public Const Tax_ProType_Kassenbeleg = "Kassenbeleg-V1"
    Public Const Tax_ProType_Bestellung = "Bestellung-V1"
    Public Const Tax_ProType_SonstigerVorgang = "SonstigerVorgang-V1"


End Module
