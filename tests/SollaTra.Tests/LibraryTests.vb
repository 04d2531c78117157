Imports System.IO
Imports IronCADHost
Imports HostScene
Imports SollaTra

''' <summary>The public calls other add-ins make on the hardware library.</summary>
Public Class LibraryTests
    Inherits HostTest

    Private Function HardwareOf(ByVal part As SceneElement) As List(Of SceneElement)
        Return part.Parent.Children.Where(Function(c) New Hardware().IsAssemblyHW(c.Shape)).ToList()
    End Function

    Private Function Holes(ByVal e As SceneElement) As Integer
        Return e.Children.Where(Function(c) c.Name.StartsWith("HOLE_HWDRILL")).Count()
    End Function

    <Fact>
    Public Sub ApplyHWConfigToNewPart_PlacesThePanelsHardware()
        Dim side = Elem("Side right")
        Dim cHardware As New Hardware
        cHardware.ApplyHWConfigToNewPart(side.Shape, "Door")

        Dim placed = HardwareOf(side).Where(Function(h) h.Id <> 20).ToList()
        Dim hinges = Assert.Single(placed)
        Assert.Equal(2, hinges.Children.Count)
    End Sub

    <Fact>
    Public Sub StartElaborateHWOnTShape_UpdatesTheHardwareOfThePanel()
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))
        Dim hinge = Elem("20")
        hinge.Children(0).Remove()

        Dim cHardware As New Hardware
        cHardware.StartElaborateHWOnTShape(Elem("Side left").TreeShape, True)

        Assert.Equal(2, hinge.Children.Count)
        Assert.Null(OpenForm(Of dlgUpdatingHW)())
    End Sub

    <Fact>
    Public Sub PreviewHardwareOnPanel_ShowsWhereTheHardwareGoes()
        Dim side = Elem("Side right")
        Dim strConfig As String = Path.Combine(TestLibrary.BinFolder, "Library", "Hardware", "Data", "Configurations", "Hinges 2.xmls")

        Dim cHardware As New Hardware(side.Shape)
        cHardware.PreviewHardwareOnPanel(side.Shape, strConfig, 6, 1, 2, 0)

        ' Direction 2 runs along the 560 mm side, where ApplyHWConfigToNewPart places the same row:
        ' 100 mm from each end, on the face at x 600.
        Dim previews = App.ActiveSceneDoc.Root.Descendants().Where(Function(e) e.Name = "TMPPreview-Element")
        Assert.Equal({"600 100 0", "600 460 0"}, previews.Select(Function(e) String.Join(" ", {0, 1, 2}.Select(Function(i) Math.Round(e.GlobalTransform()(i, 3) * 1000, 3)))))
        Assert.Equal(0, Holes(side))
    End Sub

    <Fact>
    Public Sub ListHWOnPanel_ListsTheHardwareOfThePanel()
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))
        Dim cList As New ListHWOnPanel(App, App.ActiveSceneDoc.Page)
        cList.StartElaboration(Elem("Side left").TreeShape)

        Dim dlg = OpenForm(Of dlgListHWOnPanel)()
        Assert.NotNull(dlg)
        Assert.True(dlg.TreeHW.Nodes.Count > 0)
    End Sub

    <Fact>
    Public Sub CreatePreviewShape_TheObjNamesTheMaterialFileBesideIt()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Try
            Dim strModel As String = Path.Combine(strFolder, "Hinge.ics")
            File.Copy(Path.Combine(TestLibrary.BinFolder, "Library", "Hardware", "Models", "Hinges", "Hinge.ics"), strModel)

            Call New CreatePreview().CreatePreviewShape(App.OpenNewDoc(interop.ValvaVik.eZDocType.Z_SCENE, False, True, ""), strModel, True)

            Assert.Equal("mtllib Hinge.mtl", File.ReadAllLines(Path.Combine(strFolder, "Hinge.obj"))(0))
            Assert.True(File.Exists(Path.Combine(strFolder, "Hinge.mtl")))
        Finally
            Directory.Delete(strFolder, True)
        End Try
    End Sub

End Class
