Imports IronCADHost
Imports HostScene

''' <summary>
''' Hardware on panels that stand directly in the scene, and panels drilled by hardware that
''' stands elsewhere.
''' </summary>
Public Class SceneTreeTests
    Inherits HostTest

    <Fact>
    Public Sub DropHook_OnAPanelDirectlyInTheScene_PlacesTheHardwareOnIt()
        Dim side = Elem("Side right")
        CType(App.ActiveSceneDoc.Root, interop.ValvaVik.IZAssembly).AddChild(side)

        Host.DropOnShape("20", Host.Hook("Side right", face:=5))

        Dim hinge = Elem("20")
        Assert.Same(App.ActiveSceneDoc.Root, hinge.Parent)
        Assert.Equal(2, hinge.Children.Count)
        ' On the inner face (X = 582) of the side.
        Dim x As Double, y As Double, z As Double
        hinge.GlobalTransform().GetTranslation(x, y, z)
        Assert.Equal(0.582, x, 6)
    End Sub

    <Fact>
    Public Sub ListHWOnPanel_ListsHardwareElsewhereThroughItsDrillHoles()
        Host.DropOnShape("20", Host.Hook("Side left", shift:=True, face:=6))
        ' The hinge goes with the cabinet, away from the panel it drilled.
        CType(Elem("Base cabinet 600"), interop.ValvaVik.IZAssembly).AddChild(Elem("20"))

        Dim cList As New ListHWOnPanel(App, App.ActiveSceneDoc.Page)
        cList.StartElaboration(Elem("Side left").TreeShape)

        Dim dlg = OpenForm(Of dlgListHWOnPanel)()
        Assert.Equal(1, dlg.TreeHW.Nodes.Count)
    End Sub

End Class
