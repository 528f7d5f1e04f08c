Imports clsListengeneratorLayout
Imports Xunit

Public Class LayoutTests

    ''' A layout as ResiGo's list print reads it: head, page body with table head, table and sum, foot.
    <Fact>
    Public Sub BlocksKeepTheirOrderThroughSaveAndLoad()
        ' A random name in the temp folder gives each run its own file; the file is deleted only
        ' after every assertion has passed.
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim Layout As New cListengeneratorLayout
        Layout.AddNewBlock().Blocktyp = ClsLayoutBlock.eBlocktypen.Header
        Dim Mitte As ClsLayoutBlock = Layout.AddNewBlock()
        Mitte.Blocktyp = ClsLayoutBlock.eBlocktypen.BodyPage
        ' The three table blocks go into the body's own Blocks list, not the layout's, so the top
        ' level keeps exactly three entries.
        For Each Typ In {ClsLayoutBlock.eBlocktypen.TableHeader, ClsLayoutBlock.eBlocktypen.Table, ClsLayoutBlock.eBlocktypen.TableFooter}
            Dim Block As New ClsLayoutBlock
            Block.Blocktyp = Typ
            Mitte.Blocks.Add(Block)
        Next
        Layout.AddNewBlock().Blocktyp = ClsLayoutBlock.eBlocktypen.Footer
        Layout.SaveState(Datei)

        Dim Geladen As cListengeneratorLayout = cListengeneratorLayout.LoadState(Datei)
        ' Header, BodyPage and Footer were saved, so this holds only if they share values with
        ' Seitenkopf, Seitenbericht and Seitenfuss; it also checks their order.
        Assert.Equal(New ClsLayoutBlock.eBlocktypen() {ClsLayoutBlock.eBlocktypen.Seitenkopf, ClsLayoutBlock.eBlocktypen.Seitenbericht, ClsLayoutBlock.eBlocktypen.Seitenfuss},
                     Geladen.Blocks.Select(Function(b) b.Blocktyp).ToArray())
        Dim Body As ClsLayoutBlock = Geladen.GetItem(ClsLayoutBlock.eBlocktypen.BodyPage)
        ' ListenTyp was never set in this test, yet the loaded body is expected to report True.
        Assert.True(Body.ListenTyp)
        ' Child order survives the round trip; TableHeader, Table and TableFooter are expected
        ' back as Berichtskopf, Bericht and Berichtsfuss.
        Assert.Equal(New ClsLayoutBlock.eBlocktypen() {ClsLayoutBlock.eBlocktypen.Berichtskopf, ClsLayoutBlock.eBlocktypen.Bericht, ClsLayoutBlock.eBlocktypen.Berichtsfuss},
                     Body.Blocks.Select(Function(b) b.Blocktyp).ToArray())
        ' Once the table is marked as printed, GetItem skips it and returns Nothing for that type.
        Body.GetItem(ClsLayoutBlock.eBlocktypen.Table).Bereitsgedruckt = True
        Assert.Null(Body.GetItem(ClsLayoutBlock.eBlocktypen.Table))
        IO.File.Delete(Datei)
    End Sub

    ''' A file holding some other serializable type is refused, not deserialized.
    <Fact>
    Public Sub LoadRefusesTypesNotInALayout()
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Using Stream As New IO.FileStream(Datei, IO.FileMode.Create)
            ' Version is serializable but is no layout type, so LoadState must throw
            ' SerializationException.
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(Stream, New Version(1, 0))
        End Using
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() cListengeneratorLayout.LoadState(Datei))
        IO.File.Delete(Datei)
    End Sub

End Class
