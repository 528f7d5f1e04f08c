' Nested enums that select the message type, signature unit, protocol table and signing type used
' by ClsFuncLib's signature and protocol code.
Partial Class ClsFuncLib
    Enum eSignaturMessage
        Start
        Ende
        Sammelbeleg
        Andere
    End Enum

    Enum eSignaturUnit
        None
        SignaturAT
        SignaturDE
    End Enum

    Enum eSignaturProtokollDB
        SignaturAT
        SignaturDE
    End Enum


    Enum eSignierTyp
        Kein
        Fiskaltrust
        Atrust
    End Enum

End Class
