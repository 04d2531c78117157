' Pushes the BOM edits made in the dialog's text boxes, check boxes and data grid back into the
' interop elements behind the tree, and builds that tree from the current page. Each tree-driven
' handler takes the same path: walk TreeList.SelectedNodes, take each node's DataKey, convert it
' with Utils.XFormTShapeToIZElement, then write the value through IZAssembly or IZPart depending
' on the element's Type. Grid edits work differently: they rewrite the custom properties of the
' single element held in m_objSelectedTShape and clear m_bCustomDataChanged.
Imports interop.ValvaVik
Imports Infragistics.Win.UltraWinTree
Partial Public Class dlgBOM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the part number to every selected assembly or part, skipping any node whose shape
    ''' Utils.IsPartNumberLocked reports as locked. Nodes without a DataKey, and elements of any
    ''' other type, are left unchanged.
    ''' </summary>
    Private Sub txtPartNumber_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPartNumber.Validated

        Dim curNode As UltraTreeNode

        For Each curNode In TreeList.SelectedNodes
            ' The Try sits inside the loop, so an exception on one node is caught and ignored and
            ' the remaining selected nodes are still processed.
            Try
                If Not IsNothing(curNode.DataKey) Then
                    Dim objTShape As Object
                    objTShape = curNode.DataKey
                    ' objTShape is declared As Object, so instanceshape is resolved late-bound at
                    ' run time. Only this handler checks the lock; description, quantity and the
                    ' toggles ignore it.
                    If Not Utils.IsPartNumberLocked(objTShape.instanceshape) Then
                        Dim pEl As interop.ValvaVik.IZElement
                        pEl = Utils.XFormTShapeToIZElement(objTShape)
                        If Not pEl Is Nothing Then
                            ' The same element is cast to IZAssembly or IZPart because
                            ' BOMPartNumber is set through each of those interfaces separately.
                            If pEl.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                Dim pAssem As interop.ValvaVik.IZAssembly
                                pAssem = pEl
                                pAssem.BOMPartNumber = txtPartNumber.Text
                            ElseIf pEl.Type = eZElementType.Z_ELEMENT_PART Then
                                Dim pPart As interop.ValvaVik.IZPart
                                pPart = pEl
                                pPart.BOMPartNumber = txtPartNumber.Text
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Follows the part number handler's pattern, but with no lock check, so the description is
    ''' written even to shapes whose part number is locked.
    ''' </summary>
    Private Sub txtDescription_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.Validated

        Dim curNode As UltraTreeNode

        For Each curNode In TreeList.SelectedNodes
            Try
                If Not IsNothing(curNode.DataKey) Then
                    Dim objTShape As Object
                    objTShape = curNode.DataKey
                    Dim pEl As interop.ValvaVik.IZElement
                    pEl = Utils.XFormTShapeToIZElement(objTShape)
                    If Not pEl Is Nothing Then
                        If pEl.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim pAssem As interop.ValvaVik.IZAssembly
                            pAssem = pEl
                            pAssem.BOMDescription = txtDescription.Text
                        ElseIf pEl.Type = eZElementType.Z_ELEMENT_PART Then
                            Dim pPart As interop.ValvaVik.IZPart
                            pPart = pEl
                            pPart.BOMDescription = txtDescription.Text
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        Next
    End Sub
    ''' <summary>
    ''' Applies the quantity text to each selected assembly or part, with the same per-node error
    ''' handling as the other handlers.
    ''' </summary>
    Private Sub txtQty_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQty.Validated

        Dim curNode As UltraTreeNode

        For Each curNode In TreeList.SelectedNodes
            Try
                If Not IsNothing(curNode.DataKey) Then
                    Dim objTShape As Object
                    objTShape = curNode.DataKey
                    Dim pEl As interop.ValvaVik.IZElement
                    pEl = Utils.XFormTShapeToIZElement(objTShape)
                    If Not pEl Is Nothing Then
                        If pEl.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim pAssem As interop.ValvaVik.IZAssembly
                            pAssem = pEl
                            ' Val reads only the leading number of the text. "3 pcs" sets 3, and
                            ' text with no leading digits sets 0 rather than raising an error.
                            pAssem.UserSetBOMQuantity = Val(txtQty.Text)
                        ElseIf pEl.Type = eZElementType.Z_ELEMENT_PART Then
                            Dim pPart As interop.ValvaVik.IZPart
                            pPart = pEl
                            pPart.UserSetBOMQuantity = Val(txtQty.Text)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        Next
    End Sub
    ''' <summary>
    ''' Copies the check state to IncludedInBOM on every selected assembly or part. CheckedChanged
    ''' also fires when Checked is changed from code, so setting the box while loading a selection
    ''' writes to the selected elements too.
    ''' </summary>
    Private Sub ToggleCount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleCount.CheckedChanged

        Dim curNode As UltraTreeNode

        For Each curNode In TreeList.SelectedNodes
            Try
                If Not IsNothing(curNode.DataKey) Then
                    Dim objTShape As Object
                    objTShape = curNode.DataKey
                    Dim pEl As interop.ValvaVik.IZElement
                    pEl = Utils.XFormTShapeToIZElement(objTShape)
                    If Not pEl Is Nothing Then
                        If pEl.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim pAssem As interop.ValvaVik.IZAssembly
                            pAssem = pEl
                            pAssem.IncludedInBOM = ToggleCount.Checked
                        ElseIf pEl.Type = eZElementType.Z_ELEMENT_PART Then
                            Dim pPart As interop.ValvaVik.IZPart
                            pPart = pEl
                            pPart.IncludedInBOM = ToggleCount.Checked
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Only assemblies are affected; selected parts are skipped. The second argument is the inverse
    ''' of the box, so checking it passes False.
    ''' </summary>
    Private Sub ToggleAssAsPart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAssAsPart.CheckedChanged
        Dim curNode As UltraTreeNode

        For Each curNode In TreeList.SelectedNodes
            Try
                If Not IsNothing(curNode.DataKey) Then
                    Dim objTShape As Object
                    objTShape = curNode.DataKey
                    Dim pEl As interop.ValvaVik.IZElement
                    pEl = Utils.XFormTShapeToIZElement(objTShape)
                    If Not pEl Is Nothing Then
                        If pEl.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim pAssem As interop.ValvaVik.IZAssembly
                            pAssem = pEl
                            pAssem.SetExpansionStateInBOM(True, Not ToggleAssAsPart.Checked)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        Next
    End Sub
    ''' <summary>
    ''' Every finished cell edit rewrites the element's whole custom property set from the grid.
    ''' </summary>
    Private Sub GridData_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridData.CellEndEdit
        StoreCustomDataInfo()
    End Sub
    ''' <summary>
    ''' Works on m_objSelectedTShape alone, not on every selected node. All user properties except
    ''' GARDENIA_ID and GARDENIA_IDCODE are removed and then re-added from the grid rows.
    ''' </summary>
    Private Sub StoreCustomDataInfo()
        Try
            If Not IsNothing(m_objSelectedTShape) Then
                Dim pEl As interop.ValvaVik.IZElement
                pEl = Utils.XFormTShapeToIZElement(m_objSelectedTShape)
                If Not pEl Is Nothing Then
                    Dim pCustomMgr As interop.ValvaVik.IZCustomPropMgr
                    pCustomMgr = pEl.CustomPropMgr(True)
                    If Not pCustomMgr Is Nothing Then
                        'первое удаление на всех типах User Properties
                        Dim intCount As Integer = pCustomMgr.Count
                        Dim kk As Integer
                        Dim strPropName As String
                        Dim strPropValue As String
                        Dim obj As Object

                        ' Walks from the last index down, so RemoveAt never shifts entries that
                        ' are still to be visited. With three properties, removing index 2 and
                        ' then 1 leaves index 0 where it was.
                        For kk = intCount - 1 To 0 Step -1
                            strPropName = ""
                            strPropValue = ""

                            ' GetAt returns the name and value through its arguments. Both are
                            ' reset first so that each comparison uses only this pass's result.
                            pCustomMgr.GetAt(kk, strPropName, strPropValue)
                            ' A property is kept when its name matches either reserved name. All
                            ' other properties are removed.
                            If (strPropName <> "GARDENIA_ID" And strPropName <> "GARDENIA_IDCODE") Then
                                pCustomMgr.RemoveAt(kk)
                            End If
                        Next


                        For k As Integer = 0 To GridData.Rows().Count() - 1
                            ' Rows whose name cell is read-only are not re-added from the grid.
                            If Not GridData.Rows(k).Cells(0).ReadOnly Then
                                Dim strName As String = GridData.Rows(k).Cells(0).Value
                                Dim strValue As String = GridData.Rows(k).Cells(1).Value
                                ' A row missing either its name or its value is dropped. Because
                                ' this runs after every cell edit, such a row is stored once its
                                ' second cell is committed.
                                If Not strName Is Nothing And Not strValue Is Nothing Then
                                    pCustomMgr.AddCustomProp(strName, strValue, True)
                                End If
                            End If

                        Next
                        ' The flag is cleared only after a complete rewrite. An exception jumps to
                        ' the Catch and leaves it set.
                        m_bCustomDataChanged = False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Unlike the tree handlers, errors here are reported to the user instead of being
            ' ignored.
            MessageBox.Show(ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from m_objPage, with a single root node that is expanded and checked.
    ''' </summary>
    Private Sub initTreeView()

        Dim rootNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        TreeList.BeginUpdate()  ' to freeze view update until finished with adding nodes

        ' Clearing first lets repeated calls rebuild the tree without duplicating nodes.
        TreeList.Nodes.Clear()
        ' The root uses the key "MAIN", shows the page name and keeps the page's full name in Tag.
        rootNode = TreeList.Nodes.Add("MAIN", m_objPage.name)
        rootNode.LeftImages.Add(ImageListTree.Images(0))
        rootNode.Expanded = True
        rootNode.Tag = m_objPage.fullname
        rootNode.CheckedState = Windows.Forms.CheckState.Checked

        ' The page's shapes are added below the root while updates are still suspended, so the
        ' tree is redrawn once at EndUpdate.
        populateTreeView(m_objPage.shape, rootNode, True)

        TreeList.EndUpdate()

        ' Runs only after the tree is fully rebuilt and redrawn.
        m_objPage.update()

    End Sub
End Class
