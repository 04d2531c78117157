Imports IronCADHost
Imports Infragistics.Win.UltraWinTree

Public Class BOMDialogTests
    Inherits KitchenTest

    <Fact>
    Public Sub CreateBOM_FromTheCatalog_RefusesWithoutLicence()
        Using driver As New DialogDriver()
            Host.Drop("CydeZo.BOM", "OnDragDropCreateBOM", Host.Hook())
            Assert.Contains(driver.Messages, Function(m) m.Contains("License not found"))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of Global.CydeZo.dlgBOM)())
    End Sub

    <Fact>
    Public Sub BOMDialog_ListsTheSceneAndWritesEditsBack()
        Dim dlg = OpenBOM()
        Dim cRoot As UltraTreeNode = dlg.TreeList.Nodes(0)
        Assert.Equal("MAIN", cRoot.Key)
        Assert.NotNull(FindNode(cRoot.Nodes, "Base 600"))
        Dim cDoor = FindNode(cRoot.Nodes, "Door")
        Assert.Equal("Panel", cDoor.Tag)

        SelectNode(dlg, cDoor)
        Assert.Equal("DOOR-596", dlg.txtPartNumber.Text)

        dlg.txtPartNumber.Text = "DOOR-OAK"
        Validate(dlg.txtPartNumber)
        dlg.txtDescription.Text = "Oak door"
        Validate(dlg.txtDescription)
        dlg.ToggleCount.Checked = False
        dlg.txtTitle.Text = "New kitchen"

        ' A manual count starts at 1 and takes the typed quantity.
        SelectNode(dlg, FindNode(cRoot.Nodes, "Plinth"))
        dlg.ToggleCountMan.Checked = True
        Assert.Equal(1, Elem("Plinth").UserSetBOMQuantity)
        dlg.txtQty.Text = "3"
        Validate(dlg.txtQty)
        Assert.True(Elem("Plinth").UseUserSetBOMQuantity)
        Assert.Equal(3, Elem("Plinth").UserSetBOMQuantity)

        Dim door = Elem("Door")
        Assert.Equal("DOOR-OAK", door.BOMPartNumber)
        Assert.Equal("Oak door", door.BOMDescription)
        Assert.False(door.IncludedInBOM)
        Assert.Equal("New kitchen", CStr(Host.Doc.DocProperties("GARDENIATitle")))
    End Sub

End Class
