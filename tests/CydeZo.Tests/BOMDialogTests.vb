Imports IronCADHost
Imports HostScene
Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinTree

''' <summary>
''' Tests for the BOM dialog, each run on a kitchen scene. Each test first rearranges the scene with
''' MoveUnder or Host.Doc.Add, or edits element properties, then opens the dialog with OpenBOM. It
''' then works the dialog's controls or menus and checks one of three things: the node tree, the
''' scene elements, or the files written to Folder. Actions that show message boxes, save prompts or
''' modal forms run inside a DialogDriver block, which collects the messages and answers the forms
''' as each test tells it.
''' </summary>
Public Class BOMDialogTests
    Inherits KitchenTest

    <Fact>
    Public Sub CreateBOM_FromTheCatalog_RefusesWithoutLicence()
        Using driver As New DialogDriver()
            Host.Drop("CydeZo.BOM", "OnDragDropCreateBOM", Host.Hook())
            ' The drop handler is expected to report the missing licence as a message rather than
            ' raise an exception.
            Assert.Contains(driver.Messages, Function(m) m.Contains("License not found"))
        End Using
        ' Checked after the driver is disposed, so no BOM dialog from the refused drop may still
        ' be open.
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
        ' Selecting a node loads that element's BOM part number into the text box.
        Assert.Equal("DOOR-596", dlg.txtPartNumber.Text)

        dlg.txtPartNumber.Text = "DOOR-OAK"
        ' Validate is called after each text edit because the test expects the value to reach the
        ' element through the control's validation.
        Validate(dlg.txtPartNumber)
        dlg.txtDescription.Text = "Oak door"
        Validate(dlg.txtDescription)
        dlg.ToggleCount.Checked = False
        dlg.txtTitle.Text = "New kitchen"

        ' A manual count starts at 1 and takes the typed quantity.
        SelectNode(dlg, FindNode(cRoot.Nodes, "Plinth"))
        dlg.ToggleCountMan.Checked = True
        ' Switching to a manual count already sets the quantity to 1, before any quantity is
        ' typed.
        Assert.Equal(1, Elem("Plinth").UserSetBOMQuantity)
        dlg.txtQty.Text = "3"
        Validate(dlg.txtQty)
        Assert.True(Elem("Plinth").UseUserSetBOMQuantity)
        Assert.Equal(3, Elem("Plinth").UserSetBOMQuantity)

        Dim door = Elem("Door")
        Assert.Equal("DOOR-OAK", door.BOMPartNumber)
        Assert.Equal("Oak door", door.BOMDescription)
        ' Unchecking ToggleCount earlier is expected to take the door out of the BOM.
        Assert.False(door.IncludedInBOM)
        Assert.Equal("New kitchen", CStr(Host.Doc.DocProperties("GARDENIATitle")))
    End Sub

    <Fact>
    Public Sub HardwareLyingInACabinet_IsListedAndCountedOnce()
        MoveUnder("Hinge", "Base 600")
        Dim dlg = OpenBOM()
        Dim cCabinet = FindNode(dlg.TreeList.Nodes, "Base 600")
        ' Assert.Single with a predicate fails on zero or on two matches, so the hinge must be a
        ' direct child of the cabinet node exactly once.
        Assert.Single(cCabinet.Nodes.Cast(Of UltraTreeNode)(), Function(n) n.Key = "HARDWARE_112")

        ' The hardware BOM counts the hinge cup's 2 once.
        Using driver As New DialogDriver()
            driver.AcceptSave(Path.Combine(Folder, "Kitchen_HW.xlsx"))
            dlg.ExportHardwareBOMToolStripMenuItem.PerformClick()
        End Using
        Dim cHW = Workbook.Load(Path.Combine(Folder, "Kitchen_HW.xlsx")).Worksheets(0)
        ' Searches the first 40 rows for the hinge's part number in column 1. First throws if it
        ' is missing, and the quantity sits in column 3.
        Dim iRow = Enumerable.Range(0, 40).First(Function(r) CStr(cHW.Rows(r).Cells(1).Value) = "HW-HINGE-110")
        Assert.Equal(2.0, CDbl(cHW.Rows(iRow).Cells(3).Value))
    End Sub

    <Theory>
    <InlineData("Drawers 450")>
    <InlineData("Drawers")>
    Public Sub ACabinetInACabinet_IsListedUnderItsOwnNode_AndTheRestAfterIt(ByVal strParent As String)
        ' "Base 600" directly in the other cabinet, or in its drawers assembly.
        MoveUnder("Base 600", strParent)
        Dim dlg = OpenBOM()
        Dim cOuter = FindNode(dlg.TreeList.Nodes, "Drawers 450")
        Dim cInner = FindNode(cOuter.Nodes, "Base 600")
        ' All three of these keys must sit directly under the inner cabinet's node, whichever
        ' parent the cabinet was moved into.
        For Each strKey In {"PANEL_101", "PANEL_111", "HARDWARE_112"}
            Assert.Same(cInner, dlg.TreeList.GetNodeByKey(strKey).Parent)
        Next
        ' A panel of the outer cabinet stays under the outer node rather than moving to the inner
        ' one.
        Assert.Same(cOuter, dlg.TreeList.GetNodeByKey("PANEL_201").Parent)
        Assert.NotNull(FindNode(dlg.TreeList.Nodes, "Plinth"))
        Assert.NotNull(FindNode(dlg.TreeList.Nodes, "Foot"))
    End Sub

    <Fact>
    Public Sub APanelsCompoundFeature_IsNoPartOfTheCabinet()
        ' A door lying in the cabinet, with a multi-hole (a compound shape) among its features.
        MoveUnder("Door", "Base 600")
        ' A feature child of compound type is added to the door to check that shape type is not
        ' enough to list an element.
        Host.Doc.Add(Elem("Door"), New SceneElement(interop.ValvaVik.eZElementType.Z_ELEMENT_FEATURE, "Hinge holes") With {
                     .ShapeData = New ShapeData With {.Type = DordaTra.EyeShapeTypes.triCompoundShape}})
        Dim dlg = OpenBOM()
        Assert.NotNull(FindNode(dlg.TreeList.Nodes, "Door"))
        Assert.Null(FindNode(dlg.TreeList.Nodes, "Hinge holes"))
    End Sub

    <Fact>
    Public Sub CustomDataEdits_AreStored()
        Dim door = Elem("Door")
        door.CustomProperties.Props.Add(New KeyValuePair(Of String, Object)("Supplier", "ACME"))
        Dim dlg = OpenBOM()
        SelectNode(dlg, FindNode(dlg.TreeList.Nodes, "Door"))
        dlg.GridData.Rows(0).Cells(1).Value = "BETA"
        dlg.GridData.Rows.Add("Finish", "Matt")
        ' OnCellEndEdit is protected, so reflection calls it for column 1 of row 0, as the grid
        ' would when the user finishes a cell edit.
        Dim endEdit = Sub() GetType(DataGridView).GetMethod("OnCellEndEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(dlg.GridData, {New DataGridViewCellEventArgs(1, 0)})
        endEdit()

        ' The grid's rows replace the stored properties in row order: the edited Supplier value
        ' first, then the added Finish row.
        Assert.Equal({"Supplier=BETA", "Finish=Matt"}, door.CustomProperties.Props.Select(Function(p) p.Key & "=" & CStr(p.Value)))

        ' A value the grid holds as DBNull (a cleared cell under .NET) stops the rewrite: the user
        ' is told.
        dlg.GridData.Rows(0).Cells(1).Value = DBNull.Value
        Using driver As New DialogDriver()
            endEdit()
            ' Exactly one message is expected, and no exception escapes the handler.
            Assert.Single(driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Marking_NamesAnAssemblyOutsideTheCabinetsOnce()
        ' Two panels in an assembly that no cabinet holds: the assembly takes the next cabinet
        ' name once, after the kitchen's two cabinets.
        Dim shelves = Host.Doc.Add(Nothing, New SceneElement(interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY, "Shelves"))
        MoveUnder("Plinth", "Shelves")
        MoveUnder("Door", "Shelves")
        Dim dlg = OpenBOM()
        Using driver As New DialogDriver()
            ' When the marking dialog shows, the handler fills it with prefix "C" and no suffix,
            ' turns on cabinet naming and confirms.
            driver.Answer(Of Global.CydeZo.dlgCount)(Sub(f)
                                                         f.txtCabPrefix.Text = "C"
                                                         f.txtCabSuffix.Text = ""
                                                         f.ToggleSetCabinetName.Checked = True
                                                         f.btnOk.PerformClick()
                                                     End Sub)
            dlg.MenuMarkAllElements.PerformClick()
        End Using
        ' The dialog keeps its switches for the next marking; the other tests expect this one off.
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetCabinetName", "0")
        ' With prefix "C" and two cabinets already named, the assembly becomes C3 rather than
        ' taking a name per panel.
        Assert.Equal("C3", shelves.Name)
    End Sub

    <Fact>
    Public Sub DrawersBOM_OfADottedName_RemovesItsBOM()
        ' The BOM's file name has the dot as "_", the drawers file keeps it; each export removes
        ' the other's file.
        Elem("Base 600").Name = "Base.600"
        Dim dlg = OpenBOM()
        SelectNode(dlg, FindNode(dlg.TreeList.Nodes, "Base.600"))
        Using driver As New DialogDriver()
            driver.Answer(Of Global.CydeZo.dlgBOMSetting)(Sub(f) f.btnOk.PerformClick())
            dlg.tsBtnCreateBOM.PerformClick()
        End Using
        ' The BOM export swaps the dot in Base.600 for "_" in its file name.
        Assert.True(File.Exists(Path.Combine(Folder, "Base_600.BOM")))
        dlg.tsBtnCreateBOMDrawers.PerformClick()
        Assert.True(File.Exists(Path.Combine(Folder, "Base.600_Drawers.bomd")))
        ' The drawers export has removed the BOM written just before it.
        Assert.False(File.Exists(Path.Combine(Folder, "Base_600.BOM")))
    End Sub

    <Fact>
    Public Sub TextBOM_WritesHardwareWhosePricePropertyHasNoValue()
        ' The hinge cup's price property is there but has no value: the sheet's price is written
        ' and the export goes on.
        Host.Find("113").CustomProperties.Props.Add(New KeyValuePair(Of String, Object)("GARDENIA_PRICE", Nothing))
        Dim dlg = OpenBOM()
        SelectNode(dlg, dlg.TreeList.Nodes(0))
        Using driver As New DialogDriver()
            driver.Answer(Of Global.CydeZo.dlgBOMSetting)(Sub(f) f.btnOk.PerformClick())
            dlg.tsBtnCreateBOM.PerformClick()
        End Using
        Dim strBOM = File.ReadAllText(Path.Combine(Folder, "Kitchen.BOM"))
        Assert.Contains("UnitPrice = 4.2", strBOM)
        ' A second hardware part number must also be written, so the export did not stop at the
        ' valueless price.
        Assert.Contains("PartNumber = HW-HANDLE-128", strBOM)
    End Sub

    ''' <summary>Moves an element of the scene under another.</summary>
    Private Sub MoveUnder(ByVal strElement As String, ByVal strParent As String)
        Dim e = Elem(strElement)
        ' The element is taken out of its old parent's children before it is added, so it never
        ' sits in two lists.
        e.Parent.Children.Remove(e)
        Host.Doc.Add(Elem(strParent), e)
    End Sub

End Class
