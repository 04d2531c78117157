' Builds the export dialog's tree from a shape hierarchy by having populateTreeView call itself,
' one level per call, with three inputs: a shape, the tree node to attach under, and a flag saying
' whether the branch above is still evaluated. A shape whose tsid reads as 0, or cannot be read,
' is treated as the model root; any other shape is handled as a cabinet, a group or a single
' compound part. Each node gets the shape in DataKey, a kind in Tag and an icon from
' ImageListTree, and parts and panels also get a check state. Every checked part or panel adds one
' to m_iCountPartsToExport. Suppressed elements are marked by putting "-" in front of the shape's
' own Name, a change made on the model that later checks in the same walk read back. After each
' recursive call, setCheckParentNodeState runs on the node that received the children.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports CabinetExportNCW
Imports DordaTra
Imports CYDEZO

Partial Public Class dlgExportQCAM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' objTShapeParent is late-bound, so members such as tsid, childshapes and instanceshape are
    ''' resolved at run time. bChecked is False when an enclosing element was not to be evaluated;
    ''' compound parts found under such a branch are renamed with a "-" prefix.
    ''' </summary>
    Private Sub populateTreeView(ByVal objTShapeParent As Object, ByVal cMainNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal bChecked As Boolean)
        Dim newNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        ' Starts at 0 so that a shape whose tsid cannot be read falls into the root branch below.
        Dim iParent As Long = 0
        Try
            ' Any exception from the late-bound read is swallowed, leaving iParent at 0.
            iParent = objTShapeParent.tsid
        Catch ex As Exception
        End Try
        If iParent = 0 Then ' tsid 0 - PARENT TRIBOSS MODEL
            Dim TshapesChilds As Object = objTShapeParent.childshapes
            ' The child collection is indexed from 1 to Count, so an empty collection simply skips
            ' the loop.
            Dim iNumChilds As Integer = TshapesChilds.Count
            For i As Integer = 1 To iNumChilds
                ' At the root only group and compound children are handled; other shape types add
                ' nothing.
                If TshapesChilds.Item(i).InstanceShape.Type = EyeShapeTypes.triGroupShape Then 'CARICO TUTTI I GROUP
                    Dim objInstanceShape As Object = TshapesChilds.Item(i).InstanceShape
                    ' A cabinet gets no node here: it is handed to the recursive call, which
                    ' creates its own CABINET_ node under cMainNode.
                    If Not IsAssemblyCabinet(objInstanceShape) Then
                        If IsAssemblyHW(objInstanceShape) Then
                            'nothing to do
                        ElseIf IsPROActiveElement(objInstanceShape) Then
                            'DATA51 - nothing - performace only for feet on the plinth with cut to fix
                        Else 'ASSEMBLY
                            ' The key is "ASSEMBLY" plus tsid with no separator, so a child with
                            ' tsid 15 gets the key "ASSEMBLY15".
                            newNode = cMainNode.Nodes.Add("ASSEMBLY" & TshapesChilds.Item(i).tsid, objInstanceShape.Name)
                            newNode.LeftImages.Add(ImageListTree.Images(2))
                            newNode.Tag = "ASSEMBLY"
                            newNode.DataKey = TshapesChilds.Item(i)
                            ' The recursion flag comes from this child's own evaluation state, not
                            ' from bChecked.
                            If Not (IsElementToBeEvaluate(TshapesChilds.Item(i))) Then
                                'trovati elementi soppressi ma BOM INSIDE con Parent non soppresso !!! 16/02/2016
                                populateTreeView(TshapesChilds.Item(i), newNode, False)
                            Else
                                populateTreeView(TshapesChilds.Item(i), newNode, True)
                            End If
                            ' Runs only after the recursive call has filled newNode, so it works
                            ' on the finished subtree.
                            Call setCheckParentNodeState(newNode)
                        End If
                    Else
                        If Not (IsElementToBeEvaluate(TshapesChilds.Item(i))) Then
                            'trovati elementi soppressi ma BOM INSIDE con Parent non soppresso !!! 16/02/2016
                            populateTreeView(TshapesChilds.Item(i), cMainNode, False)
                        Else
                            populateTreeView(TshapesChilds.Item(i), cMainNode, True)
                        End If
                        Call setCheckParentNodeState(cMainNode)
                    End If
                ElseIf TshapesChilds.Item(i).InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                    ' The rename happens before the architectural filter, so a suppressed
                    ' architectural part is renamed even though it gets no node.
                    If Not bChecked Then
                        If Not (IsElementToBeEvaluate(TshapesChilds.Item(i))) Then
                            'RINOMINA ELEMENTI SOPPRESSI
                            TshapesChilds.Item(i).instanceshape.Name = "-" & TshapesChilds.Item(i).instanceshape.Name
                        End If
                    End If

                    ' Architectural parts and OKEDRAFT feature elements are left out of the tree
                    ' entirely and are not counted.
                    If Not (IsArchitecturalPart(TshapesChilds.Item(i).instanceshape)) And Not IsOKEDRAFTFeaturesElement(TshapesChilds.Item(i).instanceshape) Then
                        Dim sPartNumber As String = GetPartNumber(TshapesChilds.Item(i))
                        ' The label is the name, which may now carry the "-" prefix, followed by
                        ' the part number in angle brackets, for example "Side <P100>".
                        newNode = cMainNode.Nodes.Add("PART_" & TshapesChilds.Item(i).tsid, TshapesChilds.Item(i).instanceshape.Name + " <" + sPartNumber + ">")
                        newNode.LeftImages.Add(ImageListTree.Images(7))
                        newNode.Tag = "Part"
                        newNode.DataKey = TshapesChilds.Item(i)
                        If Not (IsElementToBeEvaluate(TshapesChilds.Item(i))) Then
                            ' An unchecked node is not counted in m_iCountPartsToExport.
                            newNode.CheckedState = CheckState.Unchecked
                        Else
                            newNode.CheckedState = CheckState.Checked

                            m_iCountPartsToExport += 1
                        End If
                    End If
                End If
            Next
        Else

            ' A non-root shape that is suppressed itself, or under a suppressed parent, adds
            ' nothing, and neither do its children.
            If Not (IsElementOrParentSuppressed(objTShapeParent)) Then

                If IsAssemblyCabinet(objTShapeParent.instanceshape) Then 'CARICO PARTENDO DAL Cabinet
                    ' This node has no Tag, unlike the assembly, part and panel nodes.
                    Dim cabinetNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cMainNode.Nodes.Add("CABINET_" & objTShapeParent.tsid, objTShapeParent.instanceshape.Name)
                    cabinetNode.LeftImages.Add(ImageListTree.Images(2))
                    cabinetNode.DataKey = objTShapeParent

                    ' First pass over the cabinet's children: it gathers the panels and parts of
                    ' each component. The second pass below adds root parts and recurses into
                    ' sub-assemblies.
                    Dim iCountChild As Integer = objTShapeParent.childshapes.count
                    For index As Integer = 1 To iCountChild
                        Dim TshapesChilds As Object = objTShapeParent.childshapes.item(index) 'CABINET COMPONENT
                        'carico i pannelli
                        If IsDoorsAssembly(TshapesChilds.InstanceShape) Then
                            ' A doors assembly is skipped here only if its first child is a group,
                            ' because that kind is recursed into in the second pass. Doors whose
                            ' children are not groups are gathered here as panels and parts.
                            If (TshapesChilds.childshapes.count > 0) Then
                                If (TshapesChilds.childshapes.item(1).instanceshape.type = EyeShapeTypes.triGroupShape) Then
                                    Continue For
                                End If
                            End If
                        End If
                        ' Drawers are always walked by that recursion.
                        If IsDrawersAssembly(TshapesChilds.InstanceShape) Then Continue For

                        ' The panels are gathered from this component only, and the list is
                        ' cleared once its nodes are added.
                        Dim objPanels As ArrayList = GetTShapesPanel(TshapesChilds)
                        If objPanels.Count > 0 Then
                            For i2 = 0 To objPanels.Count - 1
                                Dim oTshapesPanel As Object = objPanels.Item(i2) 'PANELS
                                If Not (IsElementOrParentSuppressed(oTshapesPanel)) Then
                                    ' Read before any renaming, so the orientation only decides
                                    ' the icon chosen further down.
                                    Dim iOrientation As Integer = GetPanelOrientation(oTshapesPanel.instanceshape) 'debug 1: 20 panels 24/06/2014
                                    ' The panel is marked when the branch is not evaluated or when
                                    ' its parent is not to be evaluated. The StartsWith check
                                    ' stops a panel that is already marked from getting a second
                                    ' "-".
                                    If Not bChecked Or Not (IsElementToBeEvaluate(oTshapesPanel.parent)) Then
                                        If Not (oTshapesPanel.instanceshape.Name.ToString.StartsWith("-")) Then
                                            oTshapesPanel.instanceshape.Name = "-" & oTshapesPanel.instanceshape.Name
                                        End If
                                    End If
                                    Dim sPanelName As String = oTshapesPanel.instanceshape.Name
                                    Dim sPanelCode As String = GetPartNumber(oTshapesPanel)

                                    ' Keys use the "PANEL_" prefix and the label includes the
                                    ' possibly prefixed name, so a marked panel appears as "-Name
                                    ' <code>".
                                    newNode = cabinetNode.Nodes.Add("PANEL_" & oTshapesPanel.tsid, sPanelName & " <" & sPanelCode & ">")
                                    newNode.DataKey = oTshapesPanel

                                    newNode.Tag = "Panel"
                                    ' Orientation picks the icon by offset: orientation 0 uses
                                    ' image 3 and orientation 2 uses image 5. Any negative value
                                    ' falls back to image 7, the same icon used for parts.
                                    If Not iOrientation < 0 Then newNode.LeftImages.Add(ImageListTree.Images(iOrientation + 3)) Else newNode.LeftImages.Add(ImageListTree.Images(7))
                                    ' The check state comes from the panel's own evaluation flag,
                                    ' not from the "-" prefix applied above.
                                    If Not (IsElementToBeEvaluate(oTshapesPanel)) Then
                                        'elemento marcato per NON valutazione BOM
                                        newNode.CheckedState = CheckState.Unchecked
                                    Else
                                        newNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                End If
                            Next
                            objPanels.Clear()
                        End If
                        'carico le parts
                        If Not IsAssemblyHW(TshapesChilds.instanceshape) Then
                            Dim objParts As ArrayList = GetTShapesParts(TshapesChilds)
                            If objParts.Count > 0 Then
                                For i2 = 0 To objParts.Count - 1
                                    Dim oTshapesParts As Object = objParts.Item(i2) 'PARTS
                                    ' Unlike panels, a part is renamed only when it is itself not
                                    ' to be evaluated. There is no StartsWith guard here.
                                    If Not bChecked Or Not (IsElementToBeEvaluate(oTshapesParts.parent)) Then
                                        If Not (IsElementToBeEvaluate(oTshapesParts)) Then
                                            oTshapesParts.instanceshape.Name = "-" & oTshapesParts.instanceshape.Name
                                        End If
                                    End If

                                    Dim sPartName As String = oTshapesParts.instanceshape.Name
                                    Dim sPartNumber As String = GetPartNumber(oTshapesParts)


                                    'DATA39
                                    If Not IsArchitecturalPart(oTshapesParts.instanceshape) And Not IsOKEDRAFTFeaturesElement(oTshapesParts.instanceshape) Then
                                        newNode = cabinetNode.Nodes.Add("PART_" & oTshapesParts.tsid, sPartName & " <" & sPartNumber & ">")
                                        newNode.DataKey = oTshapesParts
                                        newNode.Tag = "Part"
                                        newNode.LeftImages.Add(ImageListTree.Images(7))
                                        If Not (IsElementToBeEvaluate(oTshapesParts)) Then
                                            'elemento marcato per NON valutazione BOM
                                            newNode.CheckedState = CheckState.Unchecked
                                        Else
                                            newNode.CheckedState = CheckState.Checked
                                            m_iCountPartsToExport += 1
                                        End If
                                    End If
                                Next
                                objParts.Clear()
                            End If
                        End If
                    Next
                    ' Second pass over the same children: compound children become parts directly
                    ' under the cabinet, and group children are recursed into or wrapped in an
                    ' assembly node.
                    For index As Integer = 1 To objTShapeParent.childshapes.count
                        Dim TshapesChilds As Object = objTShapeParent.childshapes.item(index) 'CABINET COMPONENT

                        ' A compound child sitting directly in the cabinet is a loose part, not a
                        ' component reached by the first pass.
                        If TshapesChilds.InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                            'IF ELEMENT FOUND IN cabinet ROOT: PARTS
                            If Not bChecked Then
                                If Not (IsElementToBeEvaluate(TshapesChilds)) Then
                                    'RINOMINA ELEMENTI SOPPRESSI
                                    TshapesChilds.instanceshape.Name = "-" & TshapesChilds.instanceshape.Name
                                End If
                            End If


                            If (Not IsArchitecturalPart(TshapesChilds.instanceshape) And Not IsOKEDRAFTFeaturesElement(TshapesChilds.instanceshape)) Then 'DATA39
                                Dim sPartNumber As String = GetPartNumber(TshapesChilds)
                                newNode = cabinetNode.Nodes.Add("PART_" & TshapesChilds.tsid, TshapesChilds.instanceshape.Name + " <" + sPartNumber + ">")
                                newNode.LeftImages.Add(ImageListTree.Images(7))
                                newNode.Tag = "Part"
                                newNode.DataKey = TshapesChilds
                                ' Here the check state comes from the "-" prefix, so a name
                                ' already marked before this walk also leaves the node unchecked.
                                If TshapesChilds.instanceshape.Name.ToString.StartsWith("-") Then
                                    newNode.CheckedState = CheckState.Unchecked
                                Else
                                    newNode.CheckedState = CheckState.Checked
                                    m_iCountPartsToExport += 1
                                End If
                            End If
                        ElseIf TshapesChilds.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                            ' Drawers and nested cabinets go to the recursive call under
                            ' cabinetNode. This is the counterpart of the Continue For in the
                            ' first pass.
                            If IsAssemblyCabinet(TshapesChilds.InstanceShape) Or IsDrawersAssembly(TshapesChilds.instanceshape) Then 'CARICO TUTTI I SOTTO-ASSEMBLY
                                If Not (IsElementToBeEvaluate(TshapesChilds)) Then
                                    populateTreeView(TshapesChilds, cabinetNode, False)
                                Else
                                    populateTreeView(TshapesChilds, cabinetNode, True)
                                End If
                                Call setCheckParentNodeState(cabinetNode)
                            ElseIf IsDoorsAssembly(TshapesChilds.instanceshape) Then
                                ' Only doors whose first child is a group are recursed into. Other
                                ' doors were handled as panels and parts in the first pass.
                                If (TshapesChilds.childshapes.count > 0) Then
                                    If (TshapesChilds.childshapes.item(1).instanceshape.type = EyeShapeTypes.triGroupShape) Then
                                        If Not (IsElementToBeEvaluate(TshapesChilds)) Then
                                            populateTreeView(TshapesChilds, cabinetNode, False)
                                        Else
                                            populateTreeView(TshapesChilds, cabinetNode, True)
                                        End If
                                        Call setCheckParentNodeState(cabinetNode)
                                    End If

                                End If

                            Else
                                ' bIsAssemblyPart ends True only if the group has no compound
                                ' child and at least one group child that is not HW. For example,
                                ' [group, HW group] gives True, while [group, compound] gives
                                ' False because the compound resets the flag and exits the loop.
                                Dim bIsAssemblyPart As Boolean = False
                                Dim i3 As Integer
                                Dim iCountChild3 As Integer = TshapesChilds.childshapes.count
                                For i3 = 1 To iCountChild3
                                    Dim TshapeSingle As Object = TshapesChilds.childshapes(i3) 'CABINET COMPONENT
                                    If TshapeSingle.InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                                        bIsAssemblyPart = False
                                        Exit For
                                    ElseIf TshapeSingle.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                                        If Not (IsAssemblyHW(TshapeSingle.instanceshape)) Then
                                            bIsAssemblyPart = True
                                        End If
                                    End If
                                Next

                                If bIsAssemblyPart Then
                                    ' The wrapping assembly node is created only for such groups.
                                    ' Mixed groups, or groups holding only HW groups, get no node
                                    ' in this pass.
                                    newNode = cabinetNode.Nodes.Add("ASSEMBLY" & TshapesChilds.tsid, TshapesChilds.instanceshape.Name)
                                    newNode.LeftImages.Add(ImageListTree.Images(2))
                                    newNode.Tag = "ASSEMBLY"
                                    newNode.DataKey = TshapesChilds
                                    Dim iCountChild2 As Integer = TshapesChilds.childshapes.count
                                    ' Only the non-HW group children are recursed into; they were
                                    ' the ones that made the flag True.
                                    For i3 = 1 To iCountChild2
                                        Dim TshapeSingle As Object = TshapesChilds.childshapes(i3) 'CABINET COMPONENT
                                        If TshapeSingle.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                                            If Not (IsAssemblyHW(TshapeSingle.instanceshape)) Then
                                                If Not (IsElementToBeEvaluate(TshapeSingle)) Then
                                                    populateTreeView(TshapeSingle, newNode, False)
                                                Else
                                                    populateTreeView(TshapeSingle, newNode, True)
                                                End If
                                                Call setCheckParentNodeState(newNode)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                    ' A final pass on the cabinet node after both loops, so it covers the panels,
                    ' parts and sub-assemblies added above.
                    Call setCheckParentNodeState(cabinetNode)
                ElseIf objTShapeParent.instanceshape.type = EyeShapeTypes.triGroupShape Then
                    ' HW and PROActive groups add no nodes, matching how the root branch skips
                    ' them.
                    If Not IsAssemblyHW(objTShapeParent.instanceshape) And Not IsPROActiveElement(objTShapeParent.instanceshape) Then
                        Dim ChildshapeColl As Object = objTShapeParent.childshapes
                        Dim iNumChilds As Integer = ChildshapeColl.Count
                        For i As Integer = 1 To iNumChilds
                            If ChildshapeColl.Item(i).InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                                Dim objInstanceShape As Object = ChildshapeColl.Item(i).InstanceShape
                                If Not IsAssemblyCabinet(objInstanceShape) Then
                                    If IsAssemblyHW(objInstanceShape) Then
                                        'nothing to do
                                    Else
                                        ' A suppressed child group is skipped, along with its
                                        ' whole subtree.
                                        If objInstanceShape.suppressed = False Then
                                            newNode = cMainNode.Nodes.Add("ASSEMBLY" & ChildshapeColl.Item(i).tsid, objInstanceShape.Name)
                                            newNode.LeftImages.Add(ImageListTree.Images(2))
                                            newNode.Tag = "ASSEMBLY"
                                            newNode.DataKey = ChildshapeColl.Item(i)
                                            ' Unlike the root branch, the recursion flag here
                                            ' comes from the "-" name prefix rather than from
                                            ' IsElementToBeEvaluate.
                                            If ChildshapeColl.Item(i).instanceshape.Name.ToString.StartsWith("-") Then
                                                populateTreeView(ChildshapeColl.Item(i), newNode, False)
                                            Else
                                                populateTreeView(ChildshapeColl.Item(i), newNode, True)
                                            End If
                                            Call setCheckParentNodeState(newNode)
                                        End If
                                    End If
                                Else
                                    ' A nested cabinet goes straight under cMainNode. When it is
                                    ' evaluated, the current bChecked is passed on, so an
                                    ' unevaluated outer branch stays unevaluated.
                                    If Not (IsElementToBeEvaluate(ChildshapeColl.Item(i))) Then
                                        populateTreeView(ChildshapeColl.Item(i), cMainNode, False)
                                    Else
                                        populateTreeView(ChildshapeColl.Item(i), cMainNode, bChecked)
                                    End If
                                    Call setCheckParentNodeState(cMainNode)
                                End If
                            Else
                                'IF ELEMENT FOUND IN wall/ASSEMBLY ROOT: PART
                                If ChildshapeColl.Item(i).instanceshape.Type = EyeShapeTypes.triCompoundShape Then
                                    ' Each compound child is checked for suppression on its own,
                                    ' because this group passed the check earlier but its children
                                    ' may not.
                                    If Not (IsElementOrParentSuppressed(ChildshapeColl.Item(i))) Then
                                        If Not bChecked Then
                                            If Not (IsElementToBeEvaluate(ChildshapeColl.Item(i))) Then
                                                'RINOMINA ELEMENTI SOPPRESSI
                                                ChildshapeColl.Item(i).instanceshape.Name = "-" & ChildshapeColl.Item(i).instanceshape.Name
                                            End If
                                        End If

                                        If Not IsArchitecturalPart(ChildshapeColl.Item(i).instanceshape) And Not IsOKEDRAFTFeaturesElement(ChildshapeColl.Item(i).instanceshape) Then 'DATA39
                                            ' Compound children of a group can appear as a panel
                                            ' or as a part, with the icon and key prefix chosen to
                                            ' match.
                                            If IsShapeAPanel(ChildshapeColl.Item(i).instanceshape) Then
                                                Dim iOrientation As Integer = GetPanelOrientation(ChildshapeColl.Item(i).instanceshape)
                                                Dim sPanelName As String = ChildshapeColl.Item(i).instanceshape.Name
                                                Dim sPanelCode As String = GetPartNumber(ChildshapeColl.Item(i))
                                                newNode = cMainNode.Nodes.Add("PANEL_" & ChildshapeColl.Item(i).tsid, sPanelName & " <" & sPanelCode & ">")
                                                newNode.DataKey = ChildshapeColl.Item(i)
                                                newNode.Tag = "Panel"
                                                If Not iOrientation < 0 Then newNode.LeftImages.Add(ImageListTree.Images(iOrientation + 3)) Else newNode.LeftImages.Add(ImageListTree.Images(7))
                                                ' The panel's check state follows the "-" prefix,
                                                ' which the rename just above may have added.
                                                If ChildshapeColl.Item(i).instanceshape.Name.ToString.StartsWith("-") Then
                                                    newNode.CheckedState = CheckState.Unchecked
                                                Else
                                                    newNode.CheckedState = CheckState.Checked
                                                    m_iCountPartsToExport += 1
                                                End If
                                            Else
                                                Dim sPartNumber As String = GetPartNumber(ChildshapeColl.Item(i))
                                                newNode = cMainNode.Nodes.Add("PART_" & ChildshapeColl.Item(i).tsid, ChildshapeColl.Item(i).instanceshape.Name + " <" + sPartNumber + ">")
                                                newNode.LeftImages.Add(ImageListTree.Images(7))
                                                newNode.Tag = "Part"
                                                newNode.DataKey = ChildshapeColl.Item(i)
                                                ' Parts in this branch take their check state from
                                                ' IsElementToBeEvaluate rather than from the name
                                                ' prefix.
                                                If Not (IsElementToBeEvaluate(ChildshapeColl.Item(i))) Then
                                                    newNode.CheckedState = CheckState.Unchecked
                                                Else
                                                    newNode.CheckedState = CheckState.Checked
                                                    m_iCountPartsToExport += 1
                                                End If
                                            End If
                                        End If '---- END NOT PART D ARCHITECTURAL ----
                                    End If
                                End If
                            End If
                        Next
                    End If
                ElseIf objTShapeParent.instanceshape.type = EyeShapeTypes.triCompoundShape Then 'SINGLE PART KITCHEN PARENT
                    ' A lone compound shape reached by the recursion becomes a single part node
                    ' directly under cMainNode.
                    If Not (IsElementOrParentSuppressed(objTShapeParent)) Then
                        If Not (IsArchitecturalPart(objTShapeParent.instanceshape)) And Not IsOKEDRAFTFeaturesElement(objTShapeParent.instanceshape) Then 'DATA39
                            Dim sPartNumber As String = GetPartNumber(objTShapeParent)

                            newNode = cMainNode.Nodes.Add("PART_" & objTShapeParent.tsid, objTShapeParent.instanceshape.Name + " <" + sPartNumber + ">")
                            newNode.LeftImages.Add(ImageListTree.Images(7))
                            newNode.Tag = "Part"
                            newNode.DataKey = objTShapeParent
                            ' No rename is done here, so a part that is not to be evaluated keeps
                            ' its name and is simply left unchecked and uncounted.
                            If Not (IsElementToBeEvaluate(objTShapeParent)) Then
                                newNode.CheckedState = CheckState.Unchecked
                            Else
                                newNode.CheckedState = CheckState.Checked
                                m_iCountPartsToExport += 1
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
