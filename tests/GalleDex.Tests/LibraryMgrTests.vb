Imports IronCADHost
Imports GalleDex

''' <summary>
''' The jobs of GalleDex.LibraryMgr, reached as the host reaches them: the page, the application
''' object and the drag-drop hook come from the host stand-in.
''' </summary>
Public Class LibraryMgrTests
    Inherits HostTest

    ''' <summary>
    ''' The manager must come up without blocking, so the test can inspect and drive the form as
    ''' soon as OpenLibrary returns.
    ''' </summary>
    <Fact>
    Public Sub OpenLibrary_ShowsTheManagerModelessOnTheLibraries()
        Dim cMgr As New LibraryMgr
        cMgr.OpenLibrary(App.ActivePage)

        Dim dlg = OpenForm(Of dlgLibraryMgr)()
        Assert.NotNull(dlg)
        Assert.True(dlg.Visible)
        Assert.False(dlg.Modal)
        Dim cRoot As TreeNode = dlg.TreeLibrary.Nodes(0)
        ' The libraries hang under a single root node, and the comparison is by text and position,
        ' so their order matters as much as their names.
        Assert.Equal({"Doors", "Drawer Bodies", "Drawer Frontals", "Panels"}, cRoot.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        ' Opened on library 0, whose folders are loaded.
        Assert.Same(cRoot.Nodes(0), dlg.TreeLibrary.SelectedNode)
        Assert.Equal("Classic", cRoot.Nodes(0).Nodes(0).Text)
        ' The manager acts on the scene: no OK/Cancel, the element goes into the scene.
        Assert.False(dlg.PanelButtons.Visible)
        ' The folder is expanded before its first element node is taken, as a user would do before
        ' picking the door.
        cRoot.Nodes(0).Nodes(0).Expand()
        dlg.TreeLibrary.SelectedNode = cRoot.Nodes(0).Nodes(0).Nodes(0)
        ' The count is taken before the click so the check below proves that exactly one child,
        ' the door, was appended at the end.
        Dim iCount As Integer = Host.Doc.Root.Children.Count
        dlg.btnAddToScene.PerformClick()
        Assert.Equal(iCount + 1, Host.Doc.Root.Children.Count)
        Assert.Equal("Door", Host.Doc.Root.Children.Last().Name)
    End Sub

    <Fact>
    Public Sub SelectElementFromLibrary_ReturnsTheChosenElementAndReopensOnIt()
        Dim cMgr As New LibraryMgr
        Dim strFile As String = Nothing
        ' SelectElementFromLibrary blocks until its dialog closes, so the expanding, selecting and
        ' OK click run from WhenShown's timer while the dialog is open.
        WhenShown(Of dlgLibraryMgr)(Sub(dlg)
                                       Dim cDoors As TreeNode = dlg.TreeLibrary.Nodes(0).Nodes(0)
                                       cDoors.Nodes(0).Expand()
                                       dlg.TreeLibrary.SelectedNode = cDoors.Nodes(0).Nodes(0)
                                       dlg.btnOk.PerformClick()
                                   End Sub,
                                   Sub() strFile = cMgr.SelectElementFromLibrary(App, 0))
        ' The call returns the full .ics path inside the library copy and also keeps the element's
        ' folder and name on the manager, which the next call opens on.
        Assert.Equal(DoorModel, strFile)
        Assert.Equal("Classic", cMgr.SelectedElementFolder)
        Assert.Equal("Door", cMgr.SelectedElementName)

        ' The next call opens on the same element: OK alone returns it again.
        WhenShown(Of dlgLibraryMgr)(Sub(dlg) dlg.btnOk.PerformClick(),
                                   Sub() strFile = cMgr.SelectElementFromLibrary(App, 0))
        Assert.Equal(DoorModel, strFile)

        ' Cancel returns nothing.
        WhenShown(Of dlgLibraryMgr)(Sub(dlg) dlg.btnCancel.PerformClick(),
                                   Sub() strFile = cMgr.SelectElementFromLibrary(App, 0))
        ' Cancel gives an empty string, not Nothing.
        Assert.Equal("", strFile)
    End Sub

    <Theory>
    <InlineData("OnDragDropStartLibraryManager")>
    <InlineData("OnDragDropSaveToLibrary")>
    Public Sub DragDropEntries_RefuseWithoutLicence(ByVal strMethod As String)
        ' Each entry point is reached through the host's drop call with a fresh hook; the refusal
        ' is a single message, and neither dialog opens.
        Dim texts = CaptureMessages(Sub() Host.Drop("GalleDex.LibraryMgr", strMethod, Host.Hook()))
        Assert.Equal(1, texts.Count)
        Assert.StartsWith("License not found !", texts(0))
        Assert.Null(OpenForm(Of dlgLibraryMgr)())
        Assert.Null(OpenForm(Of dlgSaveToLibrary)())
    End Sub

    <Fact>
    Public Sub SaveElementIntoLibrary_SavesTheSelectedElementWithItsPreview()
        ' The selected part's name becomes the default name in the save dialog, as the first check
        ' inside the callback shows.
        Host.Select("Side left")
        Dim iCount As Integer = Host.Doc.Root.Children.Count
        Dim cMgr As New LibraryMgr
        ' Library 1 (doors), as OnDragDropSaveToLibrary passes the first library of dlgSaveToLibrary.
        WhenShown(Of dlgLibrarySave)(Sub(dlg)
                                        Assert.Equal("Side left", dlg.txtName.Text)
                                        ' Renaming changes only the file name: the saved model
                                        ' still holds the text "Side left", as checked below.
                                        dlg.txtName.Text = "Side"
                                        dlg.btnOk.PerformClick()
                                    End Sub,
                                    Sub() cMgr.SaveElementIntoLibrary(App, 1))

        ' With no folder chosen in the dialog, the model goes straight into Doors\Models, and its
        ' .obj preview is written beside it.
        Dim strModel As String = Path.Combine(LibraryFolder, "Doors", "Models", "Side.ics")
        Assert.True(File.Exists(strModel))
        Assert.Contains("Side left", File.ReadAllText(strModel))
        Assert.True(File.Exists(Path.Combine(LibraryFolder, "Doors", "Models", "Side.obj")))
        ' The scene stays as it was, and active.
        Assert.Same(Host.Doc, App.ActiveDoc)
        ' After the save the scene keeps its child count, and only one document remains open.
        Assert.Equal(iCount, Host.Doc.Root.Children.Count)
        Assert.Single(App.Documents)
    End Sub

    <Fact>
    Public Sub LibrarySave_KeepsAnExistingModel()
        Host.Select("Side left")
        Dim strBefore As String = File.ReadAllText(DoorModel)
        Dim texts As List(Of String) = Nothing
        WhenShown(Of dlgLibrarySave)(Sub(dlg)
                                        ' This folder node is chosen so that, with the name Door,
                                        ' the target is the existing door model.
                                        dlg.TreeFolders.SelectedNode = dlg.TreeFolders.Nodes(0).Nodes(0)
                                        dlg.txtName.Text = "Door"
                                        ' Messages are captured around the click alone; the dialog
                                        ' is then closed here, which ends the modal call WhenShown
                                        ' is waiting on.
                                        texts = CaptureMessages(Sub() dlg.btnOk.PerformClick())
                                        dlg.Close()
                                    End Sub,
                                    Sub() Call New LibraryMgr().SaveElementIntoLibrary(App, 1))
        ' One message and unchanged file text together show that the existing model was left as it
        ' was.
        Assert.Equal({"File already exists."}, texts)
        Assert.Equal(strBefore, File.ReadAllText(DoorModel))
    End Sub

    <Fact>
    Public Sub SaveToLibrary_ReturnsTheChosenLibraryOrBelowZero()
        ' Each case uses its own dialog, so the index read after Cancel cannot be left over from
        ' the first case.
        Using dlg As New dlgSaveToLibrary
            WhenShown(Of dlgSaveToLibrary)(Sub(d)
                                              d.ListLibraries.SelectedIndex = 3
                                              d.btnOk.PerformClick()
                                          End Sub,
                                          Sub() dlg.ShowDialog())
            Assert.Equal(3, dlg.SelectedLibrary)
        End Using
        Using dlg As New dlgSaveToLibrary
            WhenShown(Of dlgSaveToLibrary)(Sub(d) d.btnCancel.PerformClick(), Sub() dlg.ShowDialog())
            ' Cancel reports a negative index, so callers only need to test for below zero.
            Assert.True(dlg.SelectedLibrary < 0)
        End Using
    End Sub

    <Fact>
    Public Sub ShowPreviewOfElement_ShowsThePreviewOfTheModel()
        ' The preview is built first, with overwrite on and in a new scene, so the preview dialog
        ' has an .obj file to load.
        Call New CreatePreview().CreatePreviewShape(App.OpenNewDoc(interop.ValvaVik.eZDocType.Z_SCENE, False, True, ""), DoorModel, True)
        Dim iEntities As Integer = -1
        WhenShown(Of dlgLibraryPreview)(Sub(dlg)
                                           ' The count is read only when the viewport is shown;
                                           ' otherwise iEntities stays at -1, so a missing preview
                                           ' fails the test differently from an empty one.
                                           If dlg.ViewportLayout1.Visible Then iEntities = dlg.ViewportLayout1.Entities.Count
                                           dlg.Close()
                                       End Sub,
                                       Sub() LibraryMgr.ShowPreviewOfElement(0, "Classic", "Door"))
        ' The door's preview loads as exactly one entity.
        Assert.Equal(1, iEntities)
    End Sub

End Class
