Imports IronCADHost
Imports HostScene
Imports interop.ValvaVik

''' <summary>The jobs the host calls on SollaTra.Hardware, on the sample cabinet and hinge.</summary>
Public Class HardwareTests
    Inherits HostTest

    Private Function Attribute(ByVal e As SceneElement, ByVal strSet As String, ByVal strName As String) As Object
        Dim cIZElement As IZElement = e
        Return cIZElement.AttributeMgr.GetAttributeSet(strSet).Item(strName).AttributeValue
    End Function

    Private Function Holes(ByVal e As SceneElement) As Integer
        Return e.Children.Where(Function(c) c.Name.StartsWith("HOLE_HWDRILL")).Count()
    End Function

    ''' <summary>The global Z axis and origin (mm) of a placed piece: {zx, zy, zz, x, y, z}.</summary>
    Private Function Placement(ByVal e As SceneElement) As Double()
        Dim m = e.GlobalTransform()
        Return {m(0, 2), m(1, 2), m(2, 2), m(0, 3) * 1000, m(1, 3) * 1000, m(2, 3) * 1000}.Select(Function(v) Math.Round(v, 6) + 0).ToArray()
    End Function

    ''' <summary>Drops the catalog hinge on the inner face of the left side.</summary>
    Private Function DropHinge(Optional ByVal bShift As Boolean = False, Optional ByVal bAlt As Boolean = False) As SceneElement
        Host.DropOnShape("20", Host.Hook("Side left", shift:=bShift, alt:=bAlt, face:=6))
        Return Elem("20")
    End Function

    <Fact>
    Public Sub DropHook_PlacesTheHardwareOnThePanelFace()
        Dim hinge = DropHinge()

        Assert.Same(Elem("Side left panel"), hinge.Parent)
        Assert.Equal("Hinge [2]", hinge.Name)
        Assert.Equal(2, CInt(Attribute(hinge, "SollaTra", "IDPart")))
        Assert.Equal(5, CInt(Attribute(hinge, "SollaTra", "IDFace")))
        Assert.Equal(2, hinge.Children.Count)
        Assert.All(hinge.Children, Sub(c) Assert.Equal("Hinge", c.Name))
        ' The panel knows its hardware.
        Dim side = Elem("Side left")
        Assert.Equal(20, CInt(side.Shape.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1).Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2000).Value))
        Assert.Equal(0, Holes(side))
    End Sub

    <Fact>
    Public Sub DropHook_WithShift_DrillsThePanel()
        DropHinge(bShift:=True)
        Assert.Equal(2, Holes(Elem("Side left")))
    End Sub

    <Fact>
    Public Sub DropHook_WithAlt_PlacesACopyOnTheOppositeFace()
        Dim hinge = DropHinge(bShift:=True, bAlt:=True)
        Dim copies = hinge.Parent.Children.Where(Function(c) c IsNot hinge AndAlso c.Name.StartsWith("Hinge")).ToList()
        Dim copy = Assert.Single(copies)
        Assert.Equal(2, CInt(Attribute(copy, "SollaTra", "IDPart")))
        Assert.Equal(4, CInt(Attribute(copy, "SollaTra", "IDFace")))
        ' The copy stands on the outer face (x 0, normal -X), 100 mm from each end of the 720 mm
        ' side, and both hinges drill the panel.
        Assert.Equal("720;560", CStr(Attribute(copy, "SollaTra", "DimLocal")))
        Assert.Equal({-1.0, 0, 0, 0, 40, 100}, Placement(copy.Children(0)))
        Assert.Equal({-1.0, 0, 0, 0, 40, 620}, Placement(copy.Children(1)))
        Assert.Equal(4, Holes(Elem("Side left")))
    End Sub

    <Fact>
    Public Sub DropHook_OnAMinFaceOfATurnedCabinet_PlacesTheHardwareOnThatFace()
        ' The cabinet turned 90 degrees about Z: the inner face of the right side (face 5, -X of
        ' the panel, at x 582 of the cabinet) faces global -Y at y 582.
        Elem("Base cabinet 600").Position = New ZMathMatrix({0, -1, 0, 0, 1, 0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
        Host.DropOnShape("20", Host.Hook("Side right", shift:=True, face:=5))

        Dim hinge = Elem("20")
        Assert.Equal("720;560", CStr(Attribute(hinge, "SollaTra", "DimLocal")))
        Assert.Equal({0, -1.0, 0, -40, 582, 100}, Placement(hinge.Children(0)))
        Assert.Equal({0, -1.0, 0, -40, 582, 620}, Placement(hinge.Children(1)))
        Assert.Equal(2, Holes(Elem("Side right")))
    End Sub

    <Fact>
    Public Sub DropHook_OffAFace_RemovesTheDroppedHardware()
        Host.DropOnShape("20", Host.Hook())
        Assert.Null(App.ActiveSceneDoc.Find(20))
    End Sub

    <Fact>
    Public Sub ExplosionLines_Suppress_ReachesTheLineOfAPartUnderItsHardware()
        Dim hinge = DropHinge()
        ' The line of a hinge part (a part, not a group) stands beside it under the hinge, named
        ' after the active configuration.
        Dim wire As SceneElement = App.ActiveSceneDoc.CreateWire()
        wire.Name = App.ActiveSceneDoc.ConfigurationMgr.ActiveConfiguration.Name
        wire.Shape.Components(DordaTra.EyeShapeComponentTypes.triWire).Add()
        CType(hinge, IZAssembly).AddChild(wire)

        Dim cLines As New Global.SollaTra.ExplosionLines(App)
        cLines.StartElaboration({Elem("Side left panel").TreeShape}, True, False, False, False)

        Assert.True(wire.Suppressed)
    End Sub

    <Fact>
    Public Sub DblClick_OpensThePlacementDialogOnTheHardware()
        DropHinge()
        Host.DoubleClick("20")
        Dim dlg = OpenForm(Of Global.SollaTra.dlgHWPlacement)()
        Assert.NotNull(dlg)
        Assert.Equal("Hinge", dlg.txtHWName.Text)

        ' Closing places the hardware again and lets it go.
        dlg.Close()
        Application.DoEvents()
        Assert.Equal(2, Elem("20").Children.Count)
        Assert.Equal("Hinge [2]", Elem("20").Name)
    End Sub

    <Fact>
    Public Sub ReloadComponent_RebuildsTheHardwareFromItsConfiguration()
        Dim hinge = DropHinge()
        Dim cHardware As New Global.SollaTra.Hardware
        hinge.Children(0).Remove()
        Assert.Equal(1, hinge.Children.Count)

        cHardware.ApplyDrills = True
        cHardware.ReloadComponent(hinge.TreeShape)

        Assert.Equal(2, hinge.Children.Count)
        Assert.Equal(2, Holes(Elem("Side left")))
    End Sub

    <Fact>
    Public Sub PanelConfigOnAnEdge_SpacesTheHardwareAlongTheEdge()
        ' What the library manager's drop on the top edge of the inner face of the left side
        ' (x 18, z 720, y 0 to 560) keeps once its licence check passed, then its "Panel config".
        Dim cHardware As New Global.SollaTra.Hardware
        Dim tHardware As Type = GetType(Global.SollaTra.Hardware)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim hook = Host.Hook("Side left", face:=6)
        hook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeEdge
        hook.HitElement.PersID = 111
        tHardware.GetField("m_cIZBaseApp", flags).SetValue(cHardware, App)
        tHardware.GetField("m_iHwnd", flags).SetValue(cHardware, App.hWnd)
        tHardware.GetField("m_objPage", flags).SetValue(cHardware, App.ActiveSceneDoc.Page)
        tHardware.GetField("m_objDropHook", flags).SetValue(cHardware, hook)
        Dim mgr As New Global.SollaTra.dlgHWLibraryMgr With {.IronCADApplication = App, .Hardware = cHardware}
        mgr.Show(Host.Frame)
        mgr.BtnConfigHWPanel.PerformClick()
        ' Mode 4: three hinges, 100 mm from each end, so 180 mm apart.
        With cHardware.Item(0)
            .HWName = "Hinge" : .HWFileName = "Hinge.ics" : .HWDir = "Hinges"
            .Mode = 4 : .Elements = 3 : .StartDistance = 100 : .EndDistance = 100 : .StepDist = 32
        End With
        OpenForm(Of Global.SollaTra.dlgHWPlacement)().btnOk.PerformClick()

        Dim placed = Elem("Side left panel").Children.Single(Function(c) cHardware.IsAssemblyHW(c.Shape))
        Assert.Equal({0, 0, 1.0, 18, 100, 720}, Placement(placed.Children(0)))
        Assert.Equal({0, 0, 1.0, 18, 280, 720}, Placement(placed.Children(1)))
        Assert.Equal({0, 0, 1.0, 18, 460, 720}, Placement(placed.Children(2)))
    End Sub

End Class
