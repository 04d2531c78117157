' Drives a modal dialog that lists the parts currently selected on a scene page as a checkable
' tree and exports them. The host first supplies the page through ICPage and the exporter through
' ElriNia. Loading then restores the saved options, builds the tree and counts the parts. Check
' changes rename parts and keep the count current, while each option control writes its value
' straight back through JalsarioMain.Utils. The Export button selects the checked parts in the
' scene, runs UpdateFeatures and can also mark the elements.
Imports System.Windows.Forms.DialogResult
Imports Infragistics.Win.UltraWinTree
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports interop.ValvaVik
Imports DordaTra
Imports JalsarioMain
Imports SollaTra

Partial Public Class dlgExportQCAM
    Inherits System.Windows.Forms.Form

    Sub New()
        JalsarioMain.Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The exporter whose UpdateFeatures runs on Export, so it must be assigned before that button
    ''' is pressed.
    ''' </summary>
    WriteOnly Property ElriNia() As ExportToQCAM
        Set(ByVal value As ExportToQCAM)
            m_cElriNiaToCAM = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because loading reads m_objPage for the root node name
    ''' and the selected items, and positions the dialog against the application frame.
    ''' </summary>
    WriteOnly Property ICPage() As Object
        Set(objPage As Object)
            m_objPage = objPage
            ' Late-bound access to a member that is not there raises an error, and Resume Next
            ' turns that into Nothing, so the second application property is tried only when the
            ' first one yields nothing.
            On Error Resume Next
            Dim cZBaseApp
            cZBaseApp = m_objPage.Application.ZIronCADApp
            If cZBaseApp Is Nothing Then
                cZBaseApp = m_objPage.Application.ZInovateApp
            End If
            ' With neither application found, m_cIZApp and m_cIZSceneDoc stay unset, and
            ' SetDialogPosition later fails inside its own Try and leaves the saved position
            ' alone.
            If cZBaseApp Is Nothing Then
                Exit Property
            End If
            m_cIZApp = cZBaseApp
            m_cIZSceneDoc = m_cIZApp.ActiveDoc
        End Set
    End Property

    ''' <summary>
    ''' Net change in the number of parts marked for export since the dialog loaded, as kept by the
    ''' check handler.
    ''' </summary>
    ReadOnly Property PartsToExport() As Integer
        Get
            Return m_iCountPartsToExport
        End Get
    End Property
    ''' <summary>
    ''' Pulls the restored dialog position back over the host frame when it falls outside the frame
    ''' bounds, and centres it on the frame in that axis.
    ''' </summary>
    Private Sub SetDialogPosition()
        Try
            Dim cZFrame As IZFrame = m_cIZApp.Frame
            Dim X As Integer
            Dim Y As Integer
            Dim W As Integer
            Dim H As Integer
            ' The later tests treat X and W as the horizontal bounds and H and Y as the vertical
            ' bounds, so the out-parameter order here decides which edge lands in which variable.
            cZFrame.GetWindowRect(X, H, W, Y)
            Dim newX As Integer = Me.Left
            Dim newY As Integer = Me.Top

            If newX < X Or newX > W Then
                ' Example: X=0, W=1920 and a form 400 wide give 960 - 200 = 760.
                newX = (X + W) / 2 - Me.Width / 2
            End If

            If newY > Y Or newY < H Then
                newY = (Y + H) / 2 - Me.Height / 2
            End If

            Me.Left = newX
            Me.Top = newY

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The ordering matters here: the position is restored and then clamped, the tree is built
    ''' while m_bOnInit blocks the check handler, and only then are the options loaded.
    ''' </summary>
    Private Sub dlgExportQCAM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        'initialize UI values
        Me.Top = Val(GetSetting("JalsarioEng-ExportQCAM", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioEng-ExportQCAM", "Dialog", "Left", Me.Left))

        Call SetDialogPosition()
        ' Keys "0" to "8" match the image indexes, and the root node uses index 0.
        ImageListTree.Images.Add("0", My.Resources.Resources.iclogored)
        ImageListTree.Images.Add("1", My.Resources.Resources.assembly_cabinet)
        ImageListTree.Images.Add("2", My.Resources.Resources.tree_assem)
        ImageListTree.Images.Add("3", My.Resources.Resources.tree_fianco)
        ImageListTree.Images.Add("4", My.Resources.Resources.tree_schiena)
        ImageListTree.Images.Add("5", My.Resources.Resources.tree_base)
        ImageListTree.Images.Add("6", My.Resources.Resources.tree_top_inc)
        ImageListTree.Images.Add("7", My.Resources.Resources.tree_generic)
        ImageListTree.Images.Add("8", My.Resources.Resources.panelferramenta)
        ' Blocks TreeList_AfterCheck while the tree is filled, so node check states set during the
        ' build neither rename parts nor change the count.
        m_bOnInit = True
        m_iCountPartsToExport = 0
        initTreeView()
        Me.ToggleExportACIS.Checked = JalsarioMain.Utils.IsOKToExportACIS
        Me.ToggleExportParasolid.Checked = JalsarioMain.Utils.IsOKToExportParasolid
        Me.ToggleExportIGES.Checked = JalsarioMain.Utils.IsOKToExportIGES
        Me.ToggleExportSTEP.Checked = JalsarioMain.Utils.IsOKToExportSTEP()
        Me.ToggleExportImgAssembly.Checked = JalsarioMain.Utils.IsOKToExportInAssemblyImageFile
        Me.ToggleExportPanelImage.Checked = JalsarioMain.Utils.IsOKToExportImageFile()

        Me.ToggleUpdateHWBeforeExport.Checked = JalsarioMain.Utils.IsOKToUpdateHWBefore
        Me.ToggleUpdateHolesBeforeExport.Checked = JalsarioMain.Utils.IsOKToUpdateHolesBefore

        Me.ToggleMarkElements.Checked = JalsarioMain.Utils.IsMarkElementsActive

        ' The two marking sub-options can be used only while marking itself is on, and
        ' ToggleMarkElements_CheckedChanged keeps this in step.
        Me.ToggleMarkByCabinet.Enabled = Me.ToggleMarkElements.Checked
        Me.ToggleUnlockPN.Enabled = Me.ToggleMarkElements.Checked

        Me.txtDir.Text = JalsarioMain.Utils.GetQCAMExportFolder
        Me.txtDirImg.Text = JalsarioMain.Utils.GetQCAMExportImageFolder
        Me.ToggleEraseFolder.Checked = JalsarioMain.Utils.GetQCAMEraseFolderBeforeToExport
        Me.ComboExportMode.SelectedIndex = JalsarioMain.Utils.GetQCAMExportStructureFolder
        Me.ToggleFileAsPartNumber.Checked = JalsarioMain.Utils.GetQCAMFileNameAsCodePart
        Me.txtStrokeBsplines.Text = JalsarioMain.Utils.GetBsplineStrokeFactor

        ' The stored code picks one of three exclusive checks, and each check's handler writes the
        ' same code back, so 0, 1 and 2 mean the same thing in both directions.
        Select Case JalsarioMain.Utils.GetOperationForFloatingFeatures
            Case 0
                Me.CheckDeleteFloating.Checked = True
            Case 1
                Me.CheckRenameFloating.Checked = True
            Case 2
                Me.CheckLeaveUnchangedFloating.Checked = True
        End Select

        ' Always shows 0 right after loading, since the count was reset above.
        Me.tsStatusLabel.Text = "Parts Selected : " & m_iCountPartsToExport
        populateTabPrjProps()
        'not init phase any more
        m_bOnInit = False
    End Sub

    ''' <summary>
    ''' Stores the position for the next time the dialog is opened, where Load restores it and
    ''' SetDialogPosition checks it again.
    ''' </summary>
    Private Sub dlgExportQCAM_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        SaveSetting("JalsarioEng-ExportQCAM", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-ExportQCAM", "Dialog", "Left", Me.Left)
    End Sub

    ''' <summary>
    ''' Selects the clicked part in the scene by passing the node's document data with False,
    ''' whereas Export passes True.
    ''' </summary>
    Private Sub TreeList_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeList.AfterSelect
        Dim pmDocData As Object
        If e.NewSelections.Count = 0 Then Exit Sub
        pmDocData = e.NewSelections.Item(0).DataKey
        Call JalsarioMain.Utils.SelectTShapeInScene(pmDocData, False)
    End Sub

    ''' <summary>
    ''' Keeps three things in step with a check change: a leading "-" on the part name marks it as
    ''' excluded, the check state spreads down to the children, and each ancestor's state is then
    ''' updated.
    ''' </summary>
    Private Sub TreeList_AfterCheck(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles TreeList.AfterCheck
        Dim bCheckState As CheckState, cNode As UltraTreeNode, pmDocData As Object
        'do not permit to check if we are onInit phase
        If m_bOnInit Then Exit Sub

        bCheckState = e.TreeNode.CheckedState
        If e.TreeNode.Key <> "MAIN" Then
            pmDocData = e.TreeNode.DataKey       ' document data
            ' Only compound shapes take part in the rename and the count, and other node kinds
            ' only pass their state on.
            If pmDocData.instanceshape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
                'codice per esportazione dei pezzi singoli
                If bCheckState = CheckState.Checked Then
                    Dim name As String = pmDocData.instanceShape.name
                    Dim pnum As String = GetPartNumber(pmDocData)
                    ' Example: checking "-Side" with part number P1 renames the part to "Side",
                    ' shows "Side <P1>" and adds 1; a name without the mark is left alone and not
                    ' counted again.
                    If name.StartsWith("-") Then
                        pmDocData.instanceShape.name = name.Substring(1)
                        e.TreeNode.Text = name.Substring(1) & " <" & pnum & ">"
                        m_iCountPartsToExport += 1
                    End If
                ElseIf bCheckState = CheckState.Unchecked Then
                    ' Unchecking prepends "-" and decrements only if the name does not already
                    ' carry the mark.
                    Dim uName As String = pmDocData.instanceShape.name
                    ' Example: unchecking "Side" renames it to "-Side", shows "-Side <P1>" and
                    ' subtracts 1, so a repeated uncheck does not subtract twice.
                    If Not uName.StartsWith("-") Then
                        pmDocData.instanceShape.name = "-" & pmDocData.instanceShape.name
                        Dim pnum As String = GetPartNumber(pmDocData)
                        e.TreeNode.Text = pmDocData.instanceShape.name + " <" + pnum + ">"
                        m_iCountPartsToExport -= 1
                    End If
                End If
            End If
        Else
            'Do nothing
        End If
        ' An indeterminate state comes only from parent propagation and says nothing about the
        ' children, so it is not pushed down.
        If bCheckState <> CheckState.Indeterminate Then
            If e.TreeNode.Nodes.Count > 0 Then
                updateChildNodes(e.TreeNode.Nodes, bCheckState)
            End If
        Else
            'do nothing
        End If
        ' Raised during the parent walk so that the parent state changes made by
        ' setCheckParentNodeState return at the top of this handler instead of running it again.
        m_bOnInit = True
        'propagate check to parent node
        cNode = e.TreeNode
        ' Walks from the direct parent up to the root, updating each ancestor in turn.
        Do
            cNode = cNode.Parent

            If Not cNode Is Nothing Then
                setCheckParentNodeState(cNode)
            End If

        Loop While Not cNode Is Nothing
        m_bOnInit = False

        Me.tsStatusLabel.Text = "Parts Selected : " & m_iCountPartsToExport
    End Sub

    ''' <summary>
    ''' Recursively gives every node under the collection the same check state, depth first.
    ''' </summary>
    Private Sub updateChildNodes(ByVal cNodes As Infragistics.Win.UltraWinTree.TreeNodesCollection, ByVal bCheckState As CheckState)
        Dim i As Integer
        Dim pmDocData As Object
        For i = 0 To cNodes.Count - 1
            ' m_bOnInit is not raised here, so when the tree raises AfterCheck for this change,
            ' each child goes through the rename and count logic itself.
            cNodes.Item(i).CheckedState = bCheckState
            pmDocData = cNodes.Item(i).DataKey       ' document data
            If Not pmDocData Is Nothing Then
            End If
            If cNodes.Item(i).Nodes.Count > 0 Then
                updateChildNodes(cNodes.Item(i).Nodes, bCheckState)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores the marking choice at once and turns the two marking sub-options on or off with it.
    ''' </summary>
    Private Sub ToggleMarkElements_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleMarkElements.CheckedChanged
        JalsarioMain.Utils.SetMarkElementsOnExport(Me.ToggleMarkElements.Checked)
        Me.ToggleMarkByCabinet.Enabled = Me.ToggleMarkElements.Checked
        Me.ToggleUnlockPN.Enabled = Me.ToggleMarkElements.Checked
    End Sub
    ''' <summary>
    ''' The three floating-feature checks each store a fixed code (0 delete, 1 rename, 2 leave
    ''' unchanged), the same codes that Load reads back.
    ''' </summary>
    Private Sub CheckDeleteFloating_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckDeleteFloating.CheckedChanged
        JalsarioMain.Utils.SetOperationForFloatingFeatures(0)
    End Sub
    Private Sub CheckRenameFloating_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckRenameFloating.CheckedChanged
        JalsarioMain.Utils.SetOperationForFloatingFeatures(1)
    End Sub
    Private Sub CheckLeaveUnchangedFloating_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckLeaveUnchangedFloating.CheckedChanged
        JalsarioMain.Utils.SetOperationForFloatingFeatures(2)
    End Sub
    Private Sub ToggleUpdateHolesBeforeExport_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleUpdateHolesBeforeExport.CheckedChanged
        JalsarioMain.Utils.SetOKToUpdateHolesBefore(Me.ToggleUpdateHolesBeforeExport.Checked)
    End Sub
    Private Sub ToggleUpdateHWBeforeExport_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleUpdateHWBeforeExport.CheckedChanged
        JalsarioMain.Utils.SetOKToUpdateHWBefore(Me.ToggleUpdateHWBeforeExport.Checked)
    End Sub
    Private Sub ToggleExportImgAssembly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleExportImgAssembly.CheckedChanged
        JalsarioMain.Utils.SetOKToExportInAssemblyImageFile(Me.ToggleExportImgAssembly.Checked)
    End Sub
    Private Sub ToggleExportPanelImage_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleExportPanelImage.CheckedChanged
        JalsarioMain.Utils.SetOKToExportImageFile(Me.ToggleExportPanelImage.Checked)
    End Sub
    Private Sub ToggleExportParasolid_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleExportParasolid.CheckedChanged
        JalsarioMain.Utils.SetOKToExportParasolid(Me.ToggleExportParasolid.Checked)
    End Sub
    Private Sub ToggleExportACIS_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleExportACIS.CheckedChanged
        JalsarioMain.Utils.SetOKToExportACIS(Me.ToggleExportACIS.Checked)
    End Sub
    Private Sub ToggleExportIGES_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleExportIGES.CheckedChanged
        JalsarioMain.Utils.SetOKToExportIGES(Me.ToggleExportIGES.Checked)
    End Sub

    Private Sub ToggleExportSTEP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleExportSTEP.CheckedChanged
        JalsarioMain.Utils.SetOKToExportSTEP(Me.ToggleExportSTEP.Checked)
    End Sub

    ''' <summary>
    ''' Only a confirmed, non-empty folder replaces the export folder, and it is stored at once
    ''' rather than on Export.
    ''' </summary>
    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Dim sSel As String
        Me.FolderBrowserDialog.Description = My.Resources.Resources.SN_EXPORTFOLDER
        If Me.FolderBrowserDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            sSel = Me.FolderBrowserDialog.SelectedPath
            If sSel <> "" Then
                Me.txtDir.Text = sSel
                JalsarioMain.Utils.SetQCAMExportFolder(sSel)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as BtnBrowse_Click, but for the image export folder, and it shares the same folder
    ''' dialog and description.
    ''' </summary>
    Private Sub BtnBrowseImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseImg.Click
        Dim sSel As String
        Me.FolderBrowserDialog.Description = My.Resources.Resources.SN_EXPORTFOLDER
        If Me.FolderBrowserDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            sSel = Me.FolderBrowserDialog.SelectedPath
            If sSel <> "" Then
                Me.txtDirImg.Text = sSel
                JalsarioMain.Utils.SetQCAMExportImageFolder(sSel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the scene selection from the tree, runs the exporter's feature update and then runs
    ''' the optional element marking, before the modal result closes the dialog.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim pmDocData As Object, cNode As UltraTreeNode, i As Integer

        ' The scene selection is cleared first so that only the parts chosen in the tree are
        ' selected for export.
        m_objPage.ClearSelectedItems()
        'controllo check stato di ogni nodo
        If Me.TreeList.Nodes.Item(0).CheckedState = CheckState.Checked Then
            For i = 0 To Me.TreeList.Nodes.Item(0).Nodes.Count - 1
                cNode = Me.TreeList.Nodes.Item(0).Nodes.Item(i)
                pmDocData = cNode.DataKey
                JalsarioMain.Utils.SelectTShapeInScene(pmDocData, True)
            Next
        Else
            'check stati dei singoli item e seleziona i pezzi solo se sono checked
            For i = 0 To Me.TreeList.Nodes.Item(0).Nodes.Count - 1
                cNode = Me.TreeList.Nodes.Item(0).Nodes.Item(i)
                If cNode.CheckedState <> CheckState.Unchecked Then
                    pmDocData = cNode.DataKey
                    JalsarioMain.Utils.SelectTShapeInScene(pmDocData, True)
                End If
            Next
        End If
        Cursor.Current = Cursors.WaitCursor
        ' Runs after the selection is built, with the wait cursor showing.
        m_cElriNiaToCAM.UpdateFeatures()

        If (Me.ToggleMarkElements.Checked) Then
            Dim cCydeZoMark As New CydeZo.MarkElements
            Dim iParentHwnd As Integer = m_objPage.application.HWND
            cCydeZoMark.ParentHwnd = iParentHwnd
            cCydeZoMark.ICBaseApp = m_cIZApp
            ' The locked part-number state is cleared only when the option is both enabled and
            ' checked, and only for first-level parts that are not unchecked.
            If Me.ToggleUnlockPN.Enabled = True And Me.ToggleUnlockPN.Checked = True Then
                Dim cNode1 As UltraTreeNode
                For i = 0 To Me.TreeList.Nodes.Item(0).Nodes.Count - 1
                    cNode1 = Me.TreeList.Nodes.Item(0).Nodes.Item(i)
                    If cNode1.CheckedState <> CheckState.Unchecked Then
                        pmDocData = cNode1.DataKey
                        cCydeZoMark.SetLockedPNStatus(pmDocData, False)
                    End If
                Next
            End If
            ' The argument is the opposite of the by-cabinet option: checked passes False and
            ' unchecked passes True.
            If Me.ToggleMarkByCabinet.Checked Then
                cCydeZoMark.StartMarkElements(Me.TreeList.Nodes.Item(0), False)
            Else
                cCydeZoMark.StartMarkElements(Me.TreeList.Nodes.Item(0), True)
            End If


        End If
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Keeps the stroke factor between 0 and 200: an empty entry or one out of range becomes "100",
    ''' so "250" becomes 100 and "150" is kept. The result is stored on each validation.
    ''' </summary>
    Private Sub txtStrokeBsplines_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStrokeBsplines.Validated
        Dim iStrokeBsplines As Integer
        If Me.txtStrokeBsplines.Text <> "" Then
            iStrokeBsplines = Val(Me.txtStrokeBsplines.Text)
            If iStrokeBsplines < 0 Or iStrokeBsplines > 200 Then
                Me.txtStrokeBsplines.Text = "100"
            End If
        Else
            Me.txtStrokeBsplines.Text = "100"
        End If
        JalsarioMain.Utils.SetBsplineStrokeFactor(Val(Me.txtStrokeBsplines.Text))

    End Sub

#Region "tree view init"
    ''' <summary>
    ''' Rebuilds the tree from scratch under a single checked root named after the page, adding one
    ''' branch for each selected tree shape.
    ''' </summary>
    Private Sub initTreeView()
        Dim cRootNode, cNode As UltraTreeNode, cpmDocConfig, pmDocConfigInstances As Object
        Dim j As Integer

        ' BeginUpdate and EndUpdate hold back redrawing while the nodes are added.
        Me.TreeList.BeginUpdate()
        Me.TreeList.Nodes.Clear()
        cRootNode = Me.TreeList.Nodes.Add("MAIN", m_objPage.name)
        cRootNode.LeftImages.Add(ImageListTree.Images.Item(0))
        cRootNode.Expanded = True
        cRootNode.Tag = "MAIN"
        cRootNode.CheckedState = CheckState.Checked

        cpmDocConfig = m_objPage.SelectedItems(eyeSelectedItemsTypes.triTreeShape)

        If cpmDocConfig.Count > 0 Then
            ' The selection collection is indexed from 1, so the loop runs from 1 to Count.
            For i As Integer = 1 To cpmDocConfig.Count
                pmDocConfigInstances = cpmDocConfig.Item(i)
                populateTreeView(pmDocConfigInstances, cRootNode, True)
            Next
        End If
        Me.TreeList.EndUpdate()
        'check the state of nodes
        For j = 0 To (Me.TreeList.Nodes.Item(0).Nodes.Count) - 1
            cNode = Me.TreeList.Nodes.Item(0).Nodes.Item(j)
            If cNode.CheckedState = CheckState.Unchecked Then
                Me.TreeList.Nodes.Item(0).CheckedState = CheckState.Indeterminate
                Exit For
            End If
        Next
    End Sub

#End Region

End Class
