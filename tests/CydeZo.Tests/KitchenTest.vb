Imports System.Reflection
Imports Microsoft.Win32
Imports IronCADHost
Imports HostScene
Imports Infragistics.Win.UltraWinTree

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the host stand-in on a copy of the sample kitchen in a folder of its own (the exports
''' write beside the scene), with the library folders pointing at the part's seed data, and closes
''' the host and every window afterwards.
''' </summary>
Public MustInherit Class KitchenTest
    Implements IDisposable

    Protected ReadOnly Folder As String
    Protected ReadOnly App As SceneApp
    Protected Shared ReadOnly BinFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Shared Sub New()
        UseOwnRegistry()
    End Sub

    Protected Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "cydezo-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(BinFolder, "kitchen.scene.xml"), Path.Combine(Folder, "Kitchen.scene.xml"))

        Using cKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\JalsarioEng")
            cKey.SetValue("ApplDir", Folder)
            cKey.SetValue("LibDir", Path.Combine(BinFolder, "data", "Library"))
        End Using

        ' The host finds the add-in class among the loaded assemblies.
        Dim tAddIn As Type = GetType(Global.CydeZo.BOM)
        App = Host.Start(Path.Combine(Folder, "Kitchen.scene.xml"))
    End Sub

    Protected Function Elem(ByVal strName As String) As SceneElement
        Return Host.Find(strName)
    End Function

    ''' <summary>
    ''' Opens the BOM dialog on the page as OnDragDropCreateBOM does once the licence check has
    ''' passed.
    ''' </summary>
    Protected Function OpenBOM() As Global.CydeZo.dlgBOM
        Dim hook As Object = Host.Hook()
        Dim dlg As New Global.CydeZo.dlgBOM
        dlg.ICPage = hook.page
        dlg.Show(New Global.CydeZo.Win32HWNDWrapper(CType(CInt(hook.application.hwnd), IntPtr)))
        Application.DoEvents()
        Return dlg
    End Function

    ''' <summary>The tree node whose text is strText, searched depth first.</summary>
    Protected Shared Function FindNode(ByVal cNodes As TreeNodesCollection, ByVal strText As String) As UltraTreeNode
        For i As Integer = 0 To cNodes.Count - 1
            If cNodes(i).Text = strText Then Return cNodes(i)
            Dim cFound = FindNode(cNodes(i).Nodes, strText)
            If cFound IsNot Nothing Then Return cFound
        Next
        Return Nothing
    End Function

    Protected Shared Sub SelectNode(ByVal dlg As Global.CydeZo.dlgBOM, ByVal cNode As UltraTreeNode)
        cNode.Selected = True
        Application.DoEvents()
    End Sub

    ''' <summary>Raises a control's Validated event, as leaving the box does.</summary>
    Protected Shared Sub Validate(ByVal c As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopHost()
        Try
            Directory.Delete(Folder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
