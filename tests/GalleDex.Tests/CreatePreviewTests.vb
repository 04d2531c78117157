Imports IronCADHost
Imports GalleDex
Imports interop.ValvaVik

''' <summary>
''' CreatePreview rebuilds the .obj previews of the library's models in a scene of the host, as
''' the library manager's preview buttons do.
''' </summary>
Public Class CreatePreviewTests
    Inherits HostTest

    Private ReadOnly Property DoorPreview As String
        Get
            Return Path.Combine(Path.GetDirectoryName(DoorModel), "Door.obj")
        End Get
    End Property

    Private Function NewScene() As IZSceneDoc
        Dim cIZDoc As IZSceneDoc = App.OpenNewDoc(eZDocType.Z_SCENE, False, True, "")
        Return cIZDoc
    End Function

    ''' <summary>
    ''' Library 0 is Doors\Models, 3 is Panels\, any other index the whole library.
    ''' </summary>
    <Theory>
    <InlineData(0, True)>
    <InlineData(3, False)>
    <InlineData(9, True)>
    Public Sub UpdateAllPreviewShapes_BuildsTheMissingPreviewsOfTheLibrary(ByVal iLibrary As Integer, ByVal bDoorBuilt As Boolean)
        Dim cIZDoc As IZSceneDoc = NewScene()
        Call New CreatePreview().UpdateAllPreviewShapes(cIZDoc, iLibrary)

        Assert.Equal(bDoorBuilt, File.Exists(DoorPreview))
        If bDoorBuilt Then
            Dim strLines() As String = File.ReadAllLines(DoorPreview)
            ' The material file is named without its folder, and the door's box is there.
            Assert.Equal("mtllib Door.mtl", strLines(0))
            Assert.Equal(8, strLines.Count(Function(l) l.StartsWith("v ")))
        End If
        ' The scene the models went through is empty again.
        Assert.Equal(0, cIZDoc.GetChildElements.Length)
        Assert.False(cIZDoc.Modified)
        Assert.Null(OpenForm(Of SollaTra.dlgUpdateInfo)())
    End Sub

    ''' <summary>
    ''' A preview is rebuilt only when its model is strictly newer.
    ''' </summary>
    <Theory>
    <InlineData(-1, True)>
    <InlineData(0, False)>
    Public Sub UpdateAllPreviewShapes_RebuildsOnlyStalePreviews(ByVal iPreviewAgeHours As Integer, ByVal bRebuilt As Boolean)
        File.WriteAllText(DoorPreview, "old preview")
        Dim dtmModel As New Date(2024, 3, 1, 12, 0, 0, DateTimeKind.Utc)
        File.SetLastWriteTimeUtc(DoorModel, dtmModel)
        File.SetLastWriteTimeUtc(DoorPreview, dtmModel.AddHours(iPreviewAgeHours))

        Call New CreatePreview().UpdateAllPreviewShapes(NewScene(), 0)

        Assert.Equal(bRebuilt, File.ReadAllText(DoorPreview) <> "old preview")
    End Sub

    <Theory>
    <InlineData(False, False)>
    <InlineData(True, True)>
    Public Sub CreatePreviewShape_KeepsAnExistingPreviewUnlessOverwriting(ByVal bOverwrite As Boolean, ByVal bRebuilt As Boolean)
        File.WriteAllText(DoorPreview, "old preview")

        Call New CreatePreview().CreatePreviewShape(NewScene(), DoorModel, bOverwrite)

        Assert.Equal(bRebuilt, File.ReadAllText(DoorPreview) <> "old preview")
    End Sub

    <Fact>
    Public Sub CreatePreviewShape_WritesThePreviewInAFolderWithAnAccent()
        Dim strModel As String = Path.Combine(LibraryFolder, "Doors", "Models", "Clàssic", "Door.ics")
        Directory.CreateDirectory(Path.GetDirectoryName(strModel))
        File.Copy(DoorModel, strModel)

        Call New CreatePreview().CreatePreviewShape(NewScene(), strModel, True)

        Assert.True(File.Exists(Path.ChangeExtension(strModel, ".obj")))
    End Sub

    <Fact>
    Public Sub LibraryManager_RecreatesThePreviewOfTheChosenElement()
        Dim cMgr As New LibraryMgr
        cMgr.OpenLibrary(App.ActivePage)
        Dim dlg = OpenForm(Of dlgLibraryMgr)()
        Dim cDoors As TreeNode = dlg.TreeLibrary.Nodes(0).Nodes(0)
        cDoors.Nodes(0).Expand()
        dlg.TreeLibrary.SelectedNode = cDoors.Nodes(0).Nodes(0)
        Assert.False(dlg.ViewportLayout1.Visible)

        dlg.btnRecreatePreview.PerformClick()

        Assert.True(File.Exists(DoorPreview))
        Assert.True(dlg.ViewportLayout1.Visible)
        ' The hidden scene is the active one only while the preview is made.
        Assert.Same(Host.Doc, App.ActiveDoc)
        dlg.Close()
        Assert.Single(App.Documents)
    End Sub

End Class
