''' <summary>
''' Builds its fixed list of criteria as soon as it is constructed: the constructor empties the
''' list, then appends seven clsSelectType entries in a set order, with the no-criterion entry at
''' index 0. Each entry's Text is the result of Mu.TransText applied to its Name. AddNew and Add can
''' append further entries after the built-in ones, and the default Item property returns entries by
''' position.
''' </summary>
Friend Class clsSelectTypen
    Inherits CollectionBase
    Private Itm As clsSelectType
    Friend Sub New()
        Me.List.Clear()
        ' Runs after the Clear, so the built-in entries always occupy indices 0 to 6.
        CreateSelectionTyps()
    End Sub
    Friend Function AddNew() As clsSelectType
        Itm = New clsSelectType
        List.Add(Itm)
        AddNew = Itm
    End Function
    Friend Sub Add(ByVal SelectTyp As clsSelectType)
        List.Add(SelectTyp)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsSelectType
        Get
            Return CType(List.Item(index), clsSelectType)
        End Get
    End Property

    Private Sub CreateSelectionTyps()
        ' Itm is reused for every block, but each block assigns a new instance before setting it,
        ' so entries already in the list are not altered.
        Itm = New clsSelectType
        Itm.Name = "Keine"
        Itm.Text = Mu.TransText(Itm.Name)
        ' This entry gets no Feldname, so its field name stays empty.
        Itm.WertTyp = clsSelectType.WertTypen.tyNichts
        List.Add(Itm)

        Itm = New clsSelectType
        Itm.Name = "Kurzname"
        Itm.Text = Mu.TransText(Itm.Name)
        Itm.WertTyp = clsSelectType.WertTypen.tyString
        Itm.Feldname = "Kurzname"
        List.Add(Itm)

        Itm = New clsSelectType
        Itm.Name = "Name1"
        Itm.Text = Mu.TransText(Itm.Name)
        Itm.WertTyp = clsSelectType.WertTypen.tyString
        Itm.Feldname = "Name1"
        List.Add(Itm)


        Itm = New clsSelectType
        Itm.Name = "PLZ"
        Itm.Text = Mu.TransText(Itm.Name)
        Itm.WertTyp = clsSelectType.WertTypen.tyString
        Itm.Feldname = "PLZ"
        List.Add(Itm)

        Itm = New clsSelectType
        ' Name and Feldname differ here: Text is derived from Name, while the field reference is
        ' NationKurz.
        Itm.Name = "Nation Kurzform"
        Itm.Text = Mu.TransText(Itm.Name)
        Itm.WertTyp = clsSelectType.WertTypen.tyString
        Itm.Feldname = "NationKurz"
        List.Add(Itm)

        ' Both turnover entries compare numbers rather than strings and point at fields whose
        ' names begin with Temp.
        Itm = New clsSelectType
        Itm.Name = "Umsatz Total"
        Itm.Text = Mu.TransText(Itm.Name)
        Itm.WertTyp = clsSelectType.WertTypen.tyZahl
        Itm.Feldname = "TempUmsatzTotal"
        List.Add(Itm)

        Itm = New clsSelectType
        Itm.Name = "Umsatz Lfd. Jahr"
        Itm.Text = Mu.TransText(Itm.Name)
        Itm.WertTyp = clsSelectType.WertTypen.tyZahl
        Itm.Feldname = "TempUmsatzLfdJahr"
        List.Add(Itm)

    End Sub
End Class
