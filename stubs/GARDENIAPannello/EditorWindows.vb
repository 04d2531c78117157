' Plain stand-ins for the editor windows of the maker's panel library: the panel editor shows the
' panel's data in a property grid (OK stores it), the material library window lists the material
' files of the panel library.
Imports System.Windows.Forms

Friend Class PanelEditor
    Inherits Form

    Public Sub New(ByVal cPanel As PanelBase)
        Text = "Panel"
        Width = 420
        Height = 560
        StartPosition = FormStartPosition.CenterScreen
        Dim cGrid As New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = cPanel}
        Dim cButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        cButtons.Controls.Add(btnCancel)
        cButtons.Controls.Add(btnOK)
        Controls.Add(cGrid)
        Controls.Add(cButtons)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

End Class

Friend Class MaterialLibraryWindow
    Inherits Form

    Public Sub New()
        Text = "Materials"
        Width = 420
        Height = 520
        StartPosition = FormStartPosition.CenterScreen
        Dim cTree As New TreeView With {.Dock = DockStyle.Fill}
        Dim strRoot As String = Utils.GetPanelFolder()
        If Path.DirectorySeparatorChar <> "\"c Then strRoot = strRoot.Replace("\"c, Path.DirectorySeparatorChar)
        For Each strKind As String In New String() {"Materials", "Covers", "Borders", "Curved"}
            Dim cKindNode As TreeNode = cTree.Nodes.Add(strKind)
            Dim strFolder As String = Path.Combine(strRoot, strKind)
            If Directory.Exists(strFolder) Then AddFolder(cKindNode, strFolder)
        Next
        Dim btnClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}
        Controls.Add(cTree)
        Controls.Add(btnClose)
        CancelButton = btnClose
    End Sub

    Private Shared Sub AddFolder(ByVal cNode As TreeNode, ByVal strFolder As String)
        For Each strSub As String In Directory.GetDirectories(strFolder)
            AddFolder(cNode.Nodes.Add(Path.GetFileName(strSub)), strSub)
        Next
        For Each strFile As String In Directory.GetFiles(strFolder, "*.dat")
            cNode.Nodes.Add(Path.GetFileNameWithoutExtension(strFile))
        Next
    End Sub

End Class
