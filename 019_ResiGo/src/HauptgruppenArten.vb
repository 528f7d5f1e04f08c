''' <summary>
''' Four main groups, Logis, Food, Beverage and NonFood, numbered 0 to 3.
''' </summary>
Friend Enum HauptgruppenArten
    Logis
    Food
    Beverage
    NonFood
End Enum
