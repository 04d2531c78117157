' Links three UltraTree grids (component replacement, reload and type change) to floating editors,
' and runs the chosen change. When a cell activates or enters edit mode, a preview button, text
' editor or combo is placed over it, and the editor's Tag is set to that cell so later events
' write back to it. The library tree, used from the text editor's dropdown, fills category nodes
' lazily and passes a chosen file or removal entry to SetHWToChange. Apply and OK both call
' ApplyChanges, which picks a run by the selected tab; the reload and type-change runs first total
' the Num cells of the qualifying child nodes into the progress bar maximum, then walk the same
' nodes again, doing the work and advancing the bar.
Partial Public Class dlgHWReplacement
    Inherits System.Windows.Forms.Form


#Region "Type Change"


    Private Sub TreeHW_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeCellActivateEventArgs) Handles TreeHWComp.BeforeCellActivate


        ' Both overlays are hidden first so activating any cell clears the editor left from the
        ' previous cell; only a Preview column shows one again.
        btnPreview.Visible = False
        txtNewElement.Visible = False

        If e.Column.Key.Contains("Preview") Then
            ' X is the cell's left edge plus one pixel, and Y adds the tree's Top to the cell's
            ' top, because the cell rectangle is measured inside the tree.
            Dim pPos As Point = New Point(e.Cell.UIElement.Rect.Left + 1, Me.TreeHWComp.Top + e.Cell.UIElement.Rect.Top)
            Dim pSize As Size = Me.btnPreview.Size
            ' Keeps the button's designed height and makes it 3 pixels narrower than the cell.
            pSize.Width = e.Cell.UIElement.Rect.Width - 3
            Me.btnPreview.Location = pPos
            Me.btnPreview.Size = pSize
            ' The cell is kept in Tag so the cell this button stands for can be read back from the
            ' button.
            Me.btnPreview.Tag = e.Cell
            Me.btnPreview.Visible = True
        End If
    End Sub

    Private Sub TreeHWType_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeCellActivateEventArgs) Handles TreeHWType.BeforeCellActivate
        btnPreviewType.Visible = False
        ComboHWType.Visible = False

        If e.Column.Key.Contains("Preview") Then
            Dim pPos As Point = New Point(e.Cell.UIElement.Rect.Left + 1, Me.TreeHWType.Top + e.Cell.UIElement.Rect.Top)
            Dim pSize As Size = Me.btnPreviewType.Size
            pSize.Width = e.Cell.UIElement.Rect.Width - 3
            Me.btnPreviewType.Location = pPos
            Me.btnPreviewType.Size = pSize
            Me.btnPreviewType.Tag = e.Cell
            Me.btnPreviewType.Visible = True
        Else
            ' In TypeNew the type combo is laid over the cell, 1 pixel narrower than it, and its
            ' Tag is set before it becomes visible.
            If e.Column.Key = "TypeNew" Then
                Dim pPos As Point = New Point(e.Cell.UIElement.Rect.Left + 1, Me.TreeHWType.Top + e.Cell.UIElement.Rect.Top)
                Dim pSize As Size = Me.ComboHWType.Size
                pSize.Width = e.Cell.UIElement.Rect.Width - 1
                Me.ComboHWType.Location = pPos
                Me.ComboHWType.Size = pSize
                Me.ComboHWType.Tag = e.Cell
                Me.ComboHWType.Visible = True
            End If
        End If

    End Sub


#End Region


#Region "Reload"
    Private Sub TreeHWReload_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeCellActivateEventArgs) Handles TreeHWReload.BeforeCellActivate
        btnPreviewReload.Visible = False
        ' Hides the type combo as well as this tab's preview button, so no combo left from the
        ' type tab stays on screen.
        ComboHWType.Visible = False

        If e.Column.Key.Contains("Preview") Then
            Dim pPos As Point = New Point(e.Cell.UIElement.Rect.Left + 1, Me.TreeHWReload.Top + e.Cell.UIElement.Rect.Top)
            Dim pSize As Size = Me.btnPreviewReload.Size
            pSize.Width = e.Cell.UIElement.Rect.Width - 3
            Me.btnPreviewReload.Location = pPos
            Me.btnPreviewReload.Size = pSize
            Me.btnPreviewReload.Tag = e.Cell
            Me.btnPreviewReload.Visible = True
        Else
            ' The Reload column gets no overlay; changes to its value are carried to child nodes
            ' in CellValueChanged.
            If e.Column.Key = "Reload" Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the new value to the Reload cell of each direct child, one level only: ticking a
    ''' group node with three children sets all three to the same value.
    ''' </summary>
    Private Sub TreeHWReload_CellValueChanged(sender As Object, e As Infragistics.Win.UltraWinTree.CellValueChangedEventArgs) Handles TreeHWReload.CellValueChanged
        Dim pCell As Infragistics.Win.UltraWinTree.UltraTreeNodeCell = e.Cell
        For i As Integer = 0 To pCell.Node.Nodes.Count - 1
            Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pCell.Node.Nodes(i)
            pNode.Cells("Reload").Value = e.CurrentValue
        Next
    End Sub
#End Region

#Region "Change Component"
    Private Sub TreeHW_BeforeCellEnterEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeCellEnterEditModeEventArgs) Handles TreeHWComp.BeforeCellEnterEditMode


        ' Hides both component overlays before deciding whether the NewElement editor is needed.
        Me.txtNewElement.Visible = False
        Me.btnPreview.Visible = False
        If e.Column.Key = "NewElement" Then
            Dim pPos As Point = New Point(e.Cell.UIElement.Rect.Left + 1, Me.TreeHWComp.Top + e.Cell.UIElement.Rect.Top)
            Dim pSize As Size = Me.txtNewElement.Size
            pSize.Width = e.Cell.UIElement.Rect.Width
            Me.txtNewElement.Location = pPos
            Me.txtNewElement.Size = pSize
            Me.txtNewElement.Tag = e.Cell
            ' The text starts as the cell's value, so the dropdown search can begin from it.
            Me.txtNewElement.Text = e.Cell.Value
            Me.txtNewElement.Visible = True
        End If
    End Sub
#End Region

#Region "Change Type"
    Private Sub TreeHWType_BeforeCellEnterEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeCellEnterEditModeEventArgs) Handles TreeHWType.BeforeCellEnterEditMode
        btnPreviewType.Visible = False
        ComboHWType.Visible = False

        If e.Column.Key = "TypeNew" Then
            Dim pPos As Point = New Point(e.Cell.UIElement.Rect.Left + 1, Me.TreeHWType.Top + e.Cell.UIElement.Rect.Top)
            Dim pSize As Size = Me.ComboHWType.Size
            pSize.Width = e.Cell.UIElement.Rect.Width
            Me.ComboHWType.Location = pPos
            Me.ComboHWType.Size = pSize
            Me.ComboHWType.Tag = e.Cell
            ' A cell that already has a type keeps the combo index chosen earlier in its Tag, and
            ' Val turns it back into a number. An empty cell falls back to index 0.
            If e.Cell.Value <> "" Then
                Me.ComboHWType.SelectedIndex = Val(CType(CType(e.Cell, Object), Infragistics.Shared.SubObjectBase).Tag)
            Else
                ' Tag is cleared while index 0 is set because SelectedIndexChanged ignores a
                ' Nothing Tag, so item 0 is not written into the empty cell just by opening it.
                ' The cell goes back into Tag afterwards.
                Me.ComboHWType.Tag = Nothing
                Me.ComboHWType.SelectedIndex = 0
                Me.ComboHWType.Tag = e.Cell
            End If

            ' Visibility is set last, because setting SelectedIndex above may run
            ' SelectedIndexChanged, which hides the combo.
            Me.ComboHWType.Visible = True
        End If



    End Sub

    ''' <summary>
    ''' Writes the chosen item's text into the cell held in Tag and the item's index into that
    ''' cell's Tag, then gives each direct child's TypeNew cell the same text and index. Nothing is
    ''' written when the text already matches, but the combo is hidden either way.
    ''' </summary>
    Private Sub ComboHWType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboHWType.SelectedIndexChanged
        If Not Me.ComboHWType.Tag Is Nothing Then
            Dim pCell As Infragistics.Win.UltraWinTree.UltraTreeNodeCell = CType(Me.ComboHWType.Tag, Infragistics.Win.UltraWinTree.UltraTreeNodeCell)
            If pCell.Value <> Me.ComboHWType.SelectedItem Then
                pCell.Value = Me.ComboHWType.SelectedItem
                ' This stored index is what BeforeCellEnterEditMode restores and what
                ' StartChangeType passes on as the new type.
                CType(pCell, Infragistics.Shared.SubObjectBase).Tag = Me.ComboHWType.SelectedIndex
                For i As Integer = 0 To pCell.Node.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pCell.Node.Nodes(i)

                    pNode.Cells("TypeNew").Value = Me.ComboHWType.SelectedItem
                    CType(pNode.Cells("TypeNew"), Infragistics.Shared.SubObjectBase).Tag = Me.ComboHWType.SelectedIndex
                Next
            End If
            Me.ComboHWType.Visible = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Chooses where the library search starts: the typed text if there is any, otherwise the
    ''' Element cell of the edited node's parent, or of the node itself when it is top-level. Any
    ''' error while reading the cell is swallowed, and nothing is searched.
    ''' </summary>
    Private Sub txtNewElement_BeforeEditorButtonDropDown(sender As Object, e As Infragistics.Win.UltraWinEditors.BeforeEditorButtonDropDownEventArgs) Handles txtNewElement.BeforeEditorButtonDropDown
        Dim pStartSearch As String = ""

        pStartSearch = Me.txtNewElement.Text

        If (pStartSearch = "") Then
            If Not Me.txtNewElement.Tag Is Nothing Then
                Try
                    Dim pCell As Infragistics.Win.UltraWinTree.UltraTreeNodeCell = CType(Me.txtNewElement.Tag, Infragistics.Win.UltraWinTree.UltraTreeNodeCell)

                    If pCell.Node.Parent Is Nothing Then
                        pStartSearch = pCell.Node.Cells("Element").Value
                    Else
                        pStartSearch = pCell.Node.Parent.Cells("Element").Value
                    End If
                Catch ex As Exception

                End Try
            End If
        End If

        If pStartSearch <> "" Then
            Me.SearchHWByName(pStartSearch)
        End If
    End Sub


    Private Sub TreeLibrary_BeforeExpand(sender As Object, e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TreeLibrary.BeforeExpand
        ' Skips expansions made while the tree is updating, so filling the tree does not start
        ' further loads.
        If Me.TreeLibrary.IsUpdating Then Exit Sub

        ' Only nodes keyed CAT_ are filled on demand; other nodes keep the children they already
        ' have.
        If e.TreeNode.Key.StartsWith("CAT_") Then
            Me.PopulateNodesCollection(e.TreeNode)
        End If
    End Sub

    ''' <summary>
    ''' Lets a click anywhere on a collapsed node expand it, not only a click on its plus-minus
    ''' sign.
    ''' </summary>
    Private Sub TreeLibrary_MouseUp(sender As Object, e As MouseEventArgs) Handles TreeLibrary.MouseUp
        Dim tree As Infragistics.Win.UltraWinTree.UltraTree = DirectCast(sender, Infragistics.Win.UltraWinTree.UltraTree)

        Dim point As Point = New Point(e.X, e.Y)
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = tree.GetNodeFromPoint(point)

        ' Now check to see if the node is expanded. If it's
        ' not expanded then expand it. 
        If Not node Is Nothing AndAlso Not node.Expanded Then

            ' However, if the node's plus-minus sign was clicked, then
            ' the node will expand or collapse so we must check for
            ' that case. Otherwise, we may expand it twice. 
            Dim expansionIndicatorRect As Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement = Nothing
            ' Finds the UI element under the mouse, to tell a click on the expansion indicator
            ' from a click on the node body.
            Dim element As Infragistics.Win.UIElement = DirectCast(tree.UIElement, Infragistics.Win.UIElement).ElementFromPoint(point)

            If TypeOf element Is Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement Then
                Return
            End If

            ' OK, expand the node since it wasn't already expanded,
            ' and the plus-minus button wasn't clicked.
            node.Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Acts only while the editor's dropdown is open and only for file leaves or the removal entry.
    ''' It shows the node's text in the editor and records it with SetHWToChange, but leaves the
    ''' dropdown open.
    ''' </summary>
    Private Sub TreeLibrary_Click(sender As Object, e As EventArgs) Handles TreeLibrary.Click
        If Me.TreeLibrary.SelectedNodes.Count > 0 Then
            Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.TreeLibrary.SelectedNodes(0)

            Dim pBtn As Infragistics.Win.UltraWinEditors.DropDownEditorButton = CType(Me.txtNewElement.ButtonsRight(0), Infragistics.Win.UltraWinEditors.DropDownEditorButton)

            If pBtn.IsDroppedDown Then

                If pNode.Key.StartsWith("FILE_") Or pNode.Key = "REMOVE_HW" Then
                    Me.txtNewElement.Text = pNode.Text
                    Me.SetHWToChange(pNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same as Click for a new selection, but also closes the dropdown and hides the
    ''' editor, which ends the edit.
    ''' </summary>
    Private Sub TreeLibrary_AfterSelect(sender As Object, e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeLibrary.AfterSelect
        If e.NewSelections.Count = 0 Then Exit Sub
        Dim pBtn As Infragistics.Win.UltraWinEditors.DropDownEditorButton = CType(Me.txtNewElement.ButtonsRight(0), Infragistics.Win.UltraWinEditors.DropDownEditorButton)

        If pBtn.IsDroppedDown Then
            If e.NewSelections(0).Key.StartsWith("FILE_") Or e.NewSelections(0).Key = "REMOVE_HW" Then
                Me.SetHWToChange(e.NewSelections(0))
                pBtn.CloseUp()
                Me.txtNewElement.Visible = False
            End If
        Else

        End If
    End Sub


    ''' <summary>
    ''' Runs the current tab's change, then resets the progress bar and calls InitTreeView while the
    ''' dialog stays open.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Me.ApplyChanges()

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Me.tsProgressBar.Value = 0
        Me.tsProgressBar.Visible = False

        Me.InitTreeView()

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default


    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.ApplyChanges()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ApplyChanges()
        ' Tab index 2 is type change, 1 is reload and 0 is replacement; any other index does
        ' nothing.
        If Me.UltraTabMain.SelectedTab.Index = 2 Then
            Me.StartChangeType()
        ElseIf Me.UltraTabMain.SelectedTab.Index = 1 Then
            Me.StartReload()
        ElseIf Me.UltraTabMain.SelectedTab.Index = 0 Then
            Me.StartReplacement()
        End If
    End Sub

    Private Sub StartReload()
        ' An empty reload tree leaves the cursor and progress bar untouched.
        If Me.TreeHWReload.Nodes.Count > 0 Then
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' The maximum starts at 1, not 0, so the bar has a range even when nothing is ticked.
            ' For two ticked nodes with Num 4 and 6, Maximum becomes 11 and Value ends at 10.
            Me.tsProgressBar.Maximum = 1
            ' Only the children of each group node under the structured root are read; a group's
            ' own Reload tick counts only through the values copied down to its children.
            For i As Integer = 0 To Me.m_cNodeHWReloadStructured.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWReloadStructured.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("Reload").Value = True Then
                        With Me.tsProgressBar
                            .Maximum = .Maximum + pNode.Cells("Num").Value
                        End With
                    End If
                Next

            Next

            ' The cosmetic root's groups add to the same maximum, because one bar covers both
            ' sets.
            For i As Integer = 0 To Me.m_cNodeHWReloadCosmetic.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWReloadCosmetic.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("Reload").Value = True Then
                        With Me.tsProgressBar
                            .Maximum = .Maximum + pNode.Cells("Num").Value
                        End With
                    End If
                Next

            Next


            ' The bar is reset and shown only after both totals are known, so the increments in
            ' the second pass stay within the maximum.
            Me.tsProgressBar.Value = 0
            Me.tsProgressBar.Visible = True
            Me.Refresh()


            For i As Integer = 0 To Me.m_cNodeHWReloadStructured.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWReloadStructured.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("Reload").Value = True Then
                        ' The node's own Tag is the value handed to ReloadComponent.
                        Dim pTag = CType(pNode, Infragistics.Shared.SubObjectBase).Tag
                        Me.m_cHardware.ReloadComponent(pTag)
                        With Me.tsProgressBar
                            .Value = .Value + pNode.Cells("Num").Value
                        End With
                        ' Repaints after each component so the bar moves while the loop blocks the
                        ' UI thread.
                        Me.Refresh()
                    End If
                Next
            Next

            For i As Integer = 0 To Me.m_cNodeHWReloadCosmetic.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWReloadCosmetic.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("Reload").Value = True Then
                        Dim pTag = CType(pNode, Infragistics.Shared.SubObjectBase).Tag
                        Me.m_cHardware.ReloadComponent(pTag)
                        With Me.tsProgressBar
                            .Value = .Value + pNode.Cells("Num").Value
                        End With
                        Me.Refresh()
                    End If
                Next
            Next


            ' Hides the bar; the caller restores the cursor and the bar's value.
            Me.tsProgressBar.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' A child node qualifies when its TypeNew text is not empty and differs from its parent
    ''' group's TypeSource text; both passes use this same test, so the totals match the increments.
    ''' </summary>
    Private Sub StartChangeType()
        If Me.TreeHWType.Nodes.Count > 0 Then
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            Me.tsProgressBar.Maximum = 1


            For i As Integer = 0 To Me.m_cNodeHWTypeStructured.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWTypeStructured.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    ' The comparison uses the parent group's TypeSource, so each child is measured
                    ' against its group's source type, not its own.
                    If pNode.Cells("TypeNew").Value <> "" Then
                        If pNode.Cells("TypeNew").Value <> pNodeStruct.Cells("TypeSource").Value Then
                            With Me.tsProgressBar
                                .Maximum = .Maximum + pNode.Cells("Num").Value
                            End With
                        End If
                    End If
                Next
            Next


            For i As Integer = 0 To Me.m_cNodeHWTypeCosmetic.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWTypeCosmetic.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("TypeNew").Value <> "" Then
                        If pNode.Cells("TypeNew").Value <> pNodeStruct.Cells("TypeSource").Value Then
                            With Me.tsProgressBar
                                .Maximum = .Maximum + pNode.Cells("Num").Value
                            End With
                        End If
                    End If
                Next
            Next

            Me.tsProgressBar.Value = 0
            Me.tsProgressBar.Visible = True
            Me.Refresh()


            For i As Integer = 0 To Me.m_cNodeHWTypeStructured.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWTypeStructured.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("TypeNew").Value <> "" Then
                        ' The new type is the combo index kept in the TypeNew cell's Tag, not the
                        ' text shown in the cell.
                        Dim pTypeNew As Integer = CType(pNode.Cells("TypeNew"), Infragistics.Shared.SubObjectBase).Tag
                        If pNode.Cells("TypeNew").Value <> pNodeStruct.Cells("TypeSource").Value Then

                            Dim pTag = CType(pNode, Infragistics.Shared.SubObjectBase).Tag

                            ' Passes the node's Tag and the new type index to ChangeHWType, then
                            ' advances the bar by the node's Num.
                            Me.ChangeHWType(pTag, pTypeNew)
                            With Me.tsProgressBar
                                .Value = .Value + pNode.Cells("Num").Value
                            End With
                            Me.Refresh()
                        End If

                    End If
                Next
            Next


            ' The cosmetic groups go through the same steps after the structured ones.
            For i As Integer = 0 To Me.m_cNodeHWTypeCosmetic.Nodes.Count - 1
                Dim pNodeStruct As Infragistics.Win.UltraWinTree.UltraTreeNode = Me.m_cNodeHWTypeCosmetic.Nodes(i)
                For k As Integer = 0 To pNodeStruct.Nodes.Count - 1
                    Dim pNode As Infragistics.Win.UltraWinTree.UltraTreeNode = pNodeStruct.Nodes(k)
                    If pNode.Cells("TypeNew").Value <> "" Then
                        Dim pTypeNew As Integer = CType(pNode.Cells("TypeNew"), Infragistics.Shared.SubObjectBase).Tag
                        If pNode.Cells("TypeNew").Value <> pNodeStruct.Cells("TypeSource").Value Then

                            Dim pTag = CType(pNode, Infragistics.Shared.SubObjectBase).Tag

                            Me.ChangeHWType(pTag, pTypeNew)
                            With Me.tsProgressBar
                                .Value = .Value + pNode.Cells("Num").Value
                            End With
                            Me.Refresh()
                        End If

                    End If
                Next
            Next


            ' Hides the bar once every qualifying node has been processed.
            Me.tsProgressBar.Visible = False
        End If
    End Sub





End Class
