Imports cDruckDocument
Imports Xunit

Public Class DruckDocumentTests

    <Fact>
    Public Sub DocumentWithAreaAndZoneLoadsBack()
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".DAT")
        Dim Doc As New DruckDocument
        Doc.Beschreibung = "Rechnung"
        Doc.PaperSizeHeight = 297
        ' Builds one document, area, zone and object, so the load has to restore three nested
        ' levels of AddNew collections.
        Dim Bereich As DruckBereich = Doc.MyDruckbereiche.AddNew()
        Bereich.BereichsTyp = 2
        Bereich.RelativTop = 0.25F
        Dim Zone As DruckZone = Bereich.MyDruckZonen.AddNew()
        Zone.ZonenTyp = 1000
        Zone.Frame = True
        Dim Objekt As DruckObject = Zone.MyDruckobjekte.AddNew()
        Objekt.Text = "Summe"
        Doc.SaveState(Datei)

        Dim Geladen As DruckDocument = DruckDocument.LoadState(Datei)
        Assert.Equal("Rechnung", Geladen.Beschreibung)
        Assert.Equal(297, Geladen.PaperSizeHeight)
        ' Assert.Single fails if the load dropped or duplicated an area, and otherwise hands back
        ' that one area for the checks below.
        Dim B As DruckBereich = Assert.Single(Geladen.MyDruckbereiche.Cast(Of DruckBereich))
        Assert.Equal(2, B.BereichsTyp)
        ' 0.25 is exact in a Single, so an exact comparison after the round trip is sound.
        Assert.Equal(0.25F, B.RelativTop)
        Dim Z As DruckZone = Assert.Single(B.MyDruckZonen.Cast(Of DruckZone))
        Assert.Equal(1000, Z.ZonenTyp)
        Assert.True(Z.Frame)
        Assert.Equal("Summe", Assert.Single(Z.MyDruckobjekte.Cast(Of DruckObject)).Text)
        IO.File.Delete(Datei)
    End Sub

    <Fact>
    Public Sub FileHoldingAnotherTypeIsRefused()
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".DAT")
        Using fs As New IO.FileStream(Datei, IO.FileMode.Create)
            Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' Version is serializable but is no part of a print document, so LoadState has to
            ' refuse it.
            bf.Serialize(fs, New Version(1, 2))
        End Using

        ' The lambda defers the call, so Assert.Throws catches the SerializationException that
        ' LoadState raises.
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() DruckDocument.LoadState(Datei))
        IO.File.Delete(Datei)
    End Sub

End Class
