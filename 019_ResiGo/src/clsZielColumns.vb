''' <summary>
''' Klasse zur Verwaltung der Zielcolumn als Listenobjekt
''' </summary>
Public Class clsZielColumn
    Public ColumnNameTable As String '      tatsächlicher Feldname in der Adresstabelle
    Public ColumnNameShow As String '       anzuzeigender Feldname
    Public MaxLength As Integer '           maximale Länge des Feldinhaltes
    ''' <summary>
    ''' ErzeugeListe sets this to "$" for every String column and to "@" for the single Date column,
    ''' so the marker follows DataType there.
    ''' </summary>
    Public ImplantTyp As String = "" '      für welche Implantaten das Feld zur Verfügung steht
    ''' <summary>
    ''' Stored as a type name in text, unlike clsColumn.DataType, which holds a System.Type;
    ''' ErzeugeListe uses only "String" and "Date".
    ''' </summary>
    Public DataType As String = "" '        DataType.String
End Class

''' <summary>
''' Typed list of clsZielColumn built on CollectionBase. It starts empty and is filled either one
''' item at a time through Add or all at once through ErzeugeListe.
''' </summary>
Public Class clsZielColumns
    Inherits System.Collections.CollectionBase

    Private cCol As clsZielColumn

    Public Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Appends without checking for duplicates, so adding a column whose ColumnNameTable is already
    ''' present leaves two entries with the same name.
    ''' </summary>
    Public Sub Add(ByVal col As clsZielColumn)
        List.Add(col)
    End Sub

    ''' <summary>
    ''' Doppelhochpunkt fürdas Listenobjekt zum Lesen bereitstellen
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsZielColumn
        Get
            ' Index is zero-based. An index outside 0 to Count - 1 makes the underlying list throw
            ' ArgumentOutOfRangeException.
            Return CType(Me.List(Index), clsZielColumn)
        End Get
    End Property

    ''' <summary>
    ''' Listenobjekt erzeugen
    ''' </summary>
    Public Sub ErzeugeListe()
        ' Appends a fixed catalogue of 26 target columns, each time in the same order, without
        ' clearing first. Calling it twice therefore lists every column twice. The order sets the
        ' indexes seen through Item: Anrede is 0, Nation 6, PLZ 8, Geburtsdatum 20 and BIC 25.
        Dim col As clsZielColumn

        col = New clsZielColumn()
        col.ColumnNameTable = "Anrede"
        ' ColumnNameShow gets the result of Mu.TransText, while ColumnNameTable keeps the literal
        ' field name, so lookups against the table must use ColumnNameTable.
        col.ColumnNameShow = Mu.TransText("Anrede")
        col.MaxLength = 20
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Titel"
        col.ColumnNameShow = Mu.TransText("Titel")
        col.MaxLength = 20
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Vorname"
        col.ColumnNameShow = Mu.TransText("Vorname")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Name1"
        col.ColumnNameShow = Mu.TransText("Name1")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Name2"
        col.ColumnNameShow = Mu.TransText("Name2")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Strasse"
        col.ColumnNameShow = Mu.TransText("Strasse")
        col.MaxLength = 200
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Nation"
        col.ColumnNameShow = Mu.TransText("Nation")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)
        ' The short form is limited to 2 characters, while Nation allows 50.
        col = New clsZielColumn()
        col.ColumnNameTable = "NationKurz"
        col.ColumnNameShow = Mu.TransText("Nation Kurzform 2 Zeichen")
        col.MaxLength = 2
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "PLZ"
        col.ColumnNameShow = Mu.TransText("PLZ")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Ort"
        col.ColumnNameShow = Mu.TransText("Ort")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        ' The table field is "Land" but the label passed for display is "Bundesland", so the two
        ' names of an entry can differ and must not be matched against each other.
        col.ColumnNameTable = "Land"
        col.ColumnNameShow = Mu.TransText("Bundesland")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)
        ' LandKurz pairs with Land the way NationKurz pairs with Nation, with the same 2-character
        ' limit.
        col = New clsZielColumn()
        col.ColumnNameTable = "LandKurz"
        col.ColumnNameShow = Mu.TransText("Bundesland Kurzform 2 Zeichen")
        col.MaxLength = 2
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Telefon"
        col.ColumnNameShow = Mu.TransText("Telefon")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Telefax"
        col.ColumnNameShow = Mu.TransText("Telefax")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        ' Another case where the field name ("Mobile") and the display label ("Handy") differ.
        col.ColumnNameTable = "Mobile"
        col.ColumnNameShow = Mu.TransText("Handy")
        col.MaxLength = 100
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Email"
        col.ColumnNameShow = Mu.TransText("E-Mail")
        col.MaxLength = 100
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "URL"
        col.ColumnNameShow = Mu.TransText("Web-Adresse (URL)")
        col.MaxLength = 100
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "Bemerkung"
        col.ColumnNameShow = Mu.TransText("Bemerkung")
        ' At 255, this is the largest MaxLength in the catalogue.
        col.MaxLength = 255
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)


        col = New clsZielColumn()
        col.ColumnNameTable = "SteuerNr"
        col.ColumnNameShow = Mu.TransText("Steuernummer")
        col.MaxLength = 20
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        col.ColumnNameTable = "UmsatzsteuerID"
        col.ColumnNameShow = Mu.TransText("Umsatzsteuer ID")
        col.MaxLength = 20
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

        col = New clsZielColumn()
        ' The only entry with DataType "Date" and ImplantTyp "@". MaxLength is still set to 20
        ' even though the value is a date.
        col.ColumnNameTable = "Geburtsdatum"
        col.ColumnNameShow = Mu.TransText("Geburtsdatum")
        col.MaxLength = 20
        col.DataType = "Date"
        col.ImplantTyp = "@"
        List.Add(col)

        ' The last five entries, Bank, Konto, BLZ, IBAN and BIC, are all String with "$". Konto
        ' and BLZ allow 20 characters, IBAN and BIC 50.
        col = New clsZielColumn()
        col.ColumnNameTable = "Bank"
        col.ColumnNameShow = Mu.TransText("Bank")
        col.MaxLength = 100
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)
        col = New clsZielColumn()
        col.ColumnNameTable = "Konto"
        col.ColumnNameShow = Mu.TransText("Konto")
        col.MaxLength = 20
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)
        col = New clsZielColumn()
        col.ColumnNameTable = "BLZ"
        col.ColumnNameShow = Mu.TransText("BLZ")
        col.MaxLength = 20
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)
        col = New clsZielColumn()
        col.ColumnNameTable = "IBAN"
        col.ColumnNameShow = Mu.TransText("IBAN")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)
        col = New clsZielColumn()
        col.ColumnNameTable = "BIC"
        col.ColumnNameShow = Mu.TransText("BIC")
        col.MaxLength = 50
        col.DataType = "String"
        col.ImplantTyp = "$"
        List.Add(col)

    End Sub

End Class
