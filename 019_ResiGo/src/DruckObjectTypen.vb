''' <summary>
''' Kinds of print object: text, image or line.
''' </summary>
Friend Enum DruckObjectTypen
    Text
    Bild
    Linie
End Enum
