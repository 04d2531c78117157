Imports IronCADHost
Imports HostScene
Imports interop.ValvaVik

''' <summary>The jobs the host calls on SollaTra.Hardware.</summary>
Public Class HardwareTests
    Inherits HostTest

    <Fact>
    Public Sub DropHook_PlacesTheHardwareOnThePanelFace()
        Dim hook = Host.Hook("Side left", face:=6)
        Host.DropOnShape("Hinge", hook)

        Dim hinge = Elem("Hinge")
        Assert.Same(Elem("Base cabinet 600"), hinge.Parent)
        Dim cIZHinge As IZElement = hinge
        Dim set1 = cIZHinge.AttributeMgr.GetAttributeSet("SollaTra")
        Assert.Equal(2L, CLng(set1.Item("IDPart").AttributeValue))
        Assert.Equal(2, hinge.Children.Count)
    End Sub

End Class
