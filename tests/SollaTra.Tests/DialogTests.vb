Imports IronCADHost
Imports HostScene
Imports SollaTra
Imports interop.ValvaVik

''' <summary>
''' The dialogs the licence-gated catalog entries open once their check passes, opened on the
''' sample scene as those entries open them.
''' </summary>
Public Class DialogTests
    Inherits HostTest

    ''' <summary>
    ''' Drops element "20" on the hook of face 6 of the left side and returns that element, so the
    ''' copy and action tests start from the same hardware.
    ''' </summary>
    Private Function DropHinge() As SceneElement
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))
        Return Elem("20")
    End Function

    <Fact>
    Public Sub Copy_CopiesTheHardwareToTheCheckedPanels()
        Dim hinge = DropHinge()
        ' As OnDragDrop_CopyHW: the selected hardware, its panel and the assembly above its cabinet.
        Dim dlg As New dlgHWCopy
        dlg.SollaTra = New Hardware(hinge.Shape)
        dlg.ICBaseApp = App
        ' Two levels up from the hardware's tree node. The part list asserted below holds the
        ' other panels but not SelectedPart, so the panel the hardware sits on is never offered as
        ' a target.
        dlg.SelectedAssembly = hinge.TreeShape.Parent.Parent
        dlg.SelectedPart = Elem("Side left").TreeShape
        dlg.ArraySelectedHW = New ArrayList From {hinge.TreeShape}
        dlg.Show(Host.Frame)
        ' Pumps pending messages so the dialog's startup work has run before ListParts is read.
        Application.DoEvents()

        Assert.Equal({"Side right", "Bottom", "Top"}, dlg.ListParts.Items.Cast(Of String)().ToArray())
        ' Only index 0, "Side right", is checked, so the copy is expected on that panel alone.
        dlg.ListParts.SetItemChecked(0, True)
        dlg.btnOk.PerformClick()

        ' Single fails if the right panel holds no hardware assembly or more than one, which also
        ' catches a copy made twice.
        Dim copy = Elem("Side right panel").Children.Single(Function(c) New Hardware().IsAssemblyHW(c.Shape))
        ' The copy keeps the hinge's two placements.
        Assert.Equal(2, copy.Children.Count)
        ' The link runs both ways: besides the copy sitting under the panel, variable 2000 of the
        ' panel's second variable component must hold the copy's Id.
        Assert.Equal(copy.Id, CInt(Elem("Side right").Shape.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1).Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2000).Value))
        ' Pressing OK both copies and hides the dialog.
        Assert.False(dlg.Visible)
    End Sub

    <Fact>
    Public Sub Action_ApplyPutsTheHardwareInTheBOMAsOneItemWhenCountOnlyHW()
        Dim hinge = DropHinge()
        Dim dlg As New dlgHWAction
        dlg.Hardware = New Hardware(hinge.Shape)
        dlg.ICBaseApp = App
        dlg.Show(Host.Frame)
        Application.DoEvents()

        dlg.CheckBOMOn.Checked = True
        dlg.ToggleCountOnlyHW.Checked = True
        ' Apply with BOM on and count-only on, without closing the dialog.
        dlg.btnApply.PerformClick()

        Dim bShowAsPart As Boolean
        ' A False expansion state means the hinge is listed collapsed, as one item; bShowAsPart is
        ' only the ByRef out value and is not checked.
        Assert.False(CType(hinge, IZAssembly).GetExpansionStateInBOM(bShowAsPart))
        Assert.True(CType(hinge, IZAssembly).IncludedInBOM)
    End Sub

    <Fact>
    Public Sub LibraryManager_PlacesTheChosenElementAtTheDrop()
        ' What OnDragDropStartHWLibraryManager keeps of a drop in empty space before it opens
        ' the manager: the page, its root shape as parent, the hit point and no rotation.
        Dim cHardware As New Hardware(Elem("Side left").Shape)
        ' Drop point x 300, y 280, z 900; only x and z are asserted after placing.
        Dim cPosition As New ICAOCommon.ICVector4d
        cPosition.SetPosition(300, 280, 900)
        Dim tHardware As Type = GetType(Hardware)
        ' PlaceSingleHW reads its drop context from private fields, so they are set by reflection
        ' with the values the drag-and-drop start would have kept.
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        tHardware.GetField("m_cIZBaseApp", flags).SetValue(cHardware, App)
        tHardware.GetField("m_objShapeParent", flags).SetValue(cHardware, App.ActiveSceneDoc.Page.shape)
        tHardware.GetField("m_cVecPosition", flags).SetValue(cHardware, cPosition)
        tHardware.GetField("m_cVecRotation", flags).SetValue(cHardware, New ICAOCommon.ICVector4d)

        ' The model is named by library folder and file name.
        cHardware.PlaceSingleHW("Hinges", "Hinge.ics")

        ' The page's root shape was given as parent, so the new element is the last child of the
        ' scene root.
        Dim placed = App.ActiveSceneDoc.Root.Children.Last()
        Assert.Equal("Hinge", placed.Name)
        ' The part number comes from the Hinge model in the test library.
        Assert.Equal("HNG-35", placed.BOMPartNumber)
        ' Compared to 6 decimal places, which absorbs floating-point error in the stored position.
        Assert.Equal(300.0, JalsarioMain.Utils.GetShapePositionX(placed.Shape), 6)
        Assert.Equal(900.0, JalsarioMain.Utils.GetShapePositionZ(placed.Shape), 6)
    End Sub

    ''' <summary>
    ''' What the library manager's drop on the inner face of the left side keeps once its licence
    ''' check passed, then its "Panel config"; the hinge is chosen for the placement.
    ''' </summary>
    Private Function OpenPanelConfig() As dlgHWPlacement
        ' Built empty, then given by reflection the app, its window handle, the page and the drop
        ' hook, the same hook DropHinge uses.
        Dim cHardware As New Hardware
        Dim tHardware As Type = GetType(Hardware)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        tHardware.GetField("m_cIZBaseApp", flags).SetValue(cHardware, App)
        tHardware.GetField("m_iHwnd", flags).SetValue(cHardware, App.hWnd)
        tHardware.GetField("m_objPage", flags).SetValue(cHardware, App.ActiveSceneDoc.Page)
        tHardware.GetField("m_objDropHook", flags).SetValue(cHardware, Host.Hook("Side left", face:=6))
        Dim mgr As New dlgHWLibraryMgr With {.IronCADApplication = App, .Hardware = cHardware}
        mgr.Show(Host.Frame)
        ' Panel config opens the placement dialog, which is then fetched from the open forms.
        mgr.BtnConfigHWPanel.PerformClick()
        ' Item(0) is filled after the dialog opened and before OK, so the placement uses these
        ' values; Elements = 2 is why two children are expected.
        With cHardware.Item(0)
            .HWName = "Hinge" : .HWFileName = "Hinge.ics" : .HWDir = "Hinges" : .Elements = 2
        End With
        Return OpenForm(Of dlgHWPlacement)()
    End Function

    Private Shared Function HWOnSideLeft() As List(Of IZElement)
        ' Hardware on the left side: the children of "Side left panel" that IsAssemblyHW accepts.
        Return Host.Find("Side left panel").Children.Where(Function(c) New Hardware().IsAssemblyHW(c.Shape)).Cast(Of IZElement)().ToList()
    End Function

    Private Shared Function Attribute(ByVal e As IZElement, ByVal strName As String) As Object
        ' Reads one value from the element's "SollaTra" attribute set.
        Return e.AttributeMgr.GetAttributeSet("SollaTra").Item(strName).AttributeValue
    End Function

    <Fact>
    Public Sub LibraryManager_PanelConfigPlacesOnTheDroppedFace()
        OpenPanelConfig().btnOk.PerformClick()

        ' Assert.Single fails if OK placed nothing or more than one assembly on the panel.
        Dim placed = Assert.Single(HWOnSideLeft())
        Assert.Equal(2, placed.GetChildrenCount())
        ' IDFace 5 is the value the placement records for the hook it was dropped on.
        Assert.Equal(5, CInt(Attribute(placed, "IDFace")))
    End Sub

    <Fact>
    Public Sub Placement_OppositeSideAndMirrorPlaceAMirroredCopy()
        Dim dlg = OpenPanelConfig()
        ' Both toggles are set before OK, so a single confirmation places the original and its
        ' copy.
        dlg.ToggleOppositeSide.Checked = True
        dlg.ToggleMirror.Checked = True
        dlg.btnOk.PerformClick()

        ' Single picks the copy by its IDFace of 4, set apart from the original's 5, and fails if
        ' it is missing or duplicated.
        Dim copy = HWOnSideLeft().Single(Function(e) CInt(Attribute(e, "IDFace")) = 4)
        ' Only the copy is checked for the mirrored flag.
        Assert.True(CBool(Attribute(copy, "HWElementMirrored")))
    End Sub

End Class
