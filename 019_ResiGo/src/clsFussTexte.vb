''' <summary>
''' Loads every FussText row into a typed list when constructed. Each row becomes a new clsFussText,
''' filled through its setters rather than its loading constructor. Items are reached by zero-based
''' position through the default Item property.
''' </summary>
Friend Class clsFussTexte
    Inherits System.Collections.CollectionBase

    Private CItem As clsFussText
#Region "New"
    Friend Sub New()
        List.Clear()
        LeseFussTexte()
    End Sub
#End Region
#Region "Lesen"
    Private Sub LeseFussTexte()
        Dim FussTexteReader As OleDb.OleDbDataReader = Con.ReaderRead("SELECT * FROM FussText;")
        While FussTexteReader.Read
            CItem = New clsFussText
            With CItem
                .Kennung = Fl.GetString("FussText", FussTexteReader)
                .FussText = Fl.GetString("LangText", FussTexteReader)
                .LayoutArt = Fl.GetInt("LayoutArt", FussTexteReader)
            End With
            List.Add(CItem)
        End While
        Con.ReaderClos(FussTexteReader)
    End Sub
#End Region
#Region "Standard-Routinen"
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsFussText
        Get
            Return CType(List(index), clsFussText)
        End Get
    End Property
#End Region
End Class
