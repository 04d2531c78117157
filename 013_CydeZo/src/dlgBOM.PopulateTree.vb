' Builds the dialog's tree of exportable items by walking a late-bound shape hierarchy. Cabinets,
' panels, parts, mouldings, hardware assemblies and PROActive elements become keyed, checkable
' UltraTree nodes with icons. populateTreeView calls itself for nested group shapes and passes
' down a checked flag; it calls populateHWTreeView to fill hardware nodes and
' setCheckParentNodeState after recursive fills. Exclusion is carried by a leading "-" on a
' shape's name: an unchecked pass writes that prefix into the model's shape names, and a node
' whose shape name begins with "-" is created unchecked. Each node created checked adds one to the
' shared m_iCountPartsToExport counter, and each node key is a type prefix joined to the shape's
' tsid.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTabControl
Imports System.Windows.Forms
Imports System.Drawing

Imports Infragistics.Documents.Excel
Imports Infragistics.Shared
Imports DordaTra

Partial Public Class dlgBOM
    Inherits Form

#Region "Form Functions"

#Region "tree nodes"

    ''' <summary>
    ''' Adds nodes under cMainNode for the contents of objTShapeParent. Because objTShapeParent is
    ''' an Object, its members (tsid, childshapes, instanceshape) are resolved only at run time.
    ''' When bChecked is false, shapes handled in this call get a "-" written onto their names
    ''' before their nodes are made, so they come out unchecked. A parent whose tsid is zero or
    ''' unreadable is walked as a plain container. Otherwise it is treated as a shape in its own
    ''' right, and only if it is not suppressed.
    ''' </summary>
    Private Sub populateTreeView(ByVal objTShapeParent As Object, ByVal cMainNode As UltraTreeNode, ByVal bChecked As Boolean)
        Dim cNewNode As UltraTreeNode
        Dim lid As Long = 0

        ' If the object has no readable tsid, the exception is swallowed and lid stays 0, which
        ' sends the object to the container branch below.
        Try
            lid = objTShapeParent.tsid
        Catch ex As Exception

        End Try

        If (lid = 0) Then
            With objTShapeParent.childshapes
                ' childshapes is indexed from 1 to Count. Group shapes split into cabinet,
                ' hardware, PROActive and other groups; compound shapes become PROActive or part
                ' leaves. This branch makes no suppression test.
                For j As Integer = 1 To .Count

                    If (.Item(j).InstanceShape.Type = EyeShapeTypes.triGroupShape) Then
                        Dim ComponentShape As Object
                        ComponentShape = .Item(j).InstanceShape
                        ' Nested cabinets recurse into the same cMainNode, with the checked flag
                        ' taken from their own name rather than from bChecked. A cabinet named
                        ' "-Base" recurses unchecked, while "Base" recurses checked even inside an
                        ' unchecked call.
                        If Utils.IsAssemblyCabinet(ComponentShape) Then
                            If (.Item(j).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                populateTreeView(.Item(j), cMainNode, False)
                            Else
                                populateTreeView(.Item(j), cMainNode, True)
                            End If
                            ' Called only after the recursive fill has added this child's nodes,
                            ' so those nodes already exist under cMainNode.
                            setCheckParentNodeState(cMainNode)

                        ElseIf Utils.IsAssemblyHW(ComponentShape) Then
                            ' A hardware group becomes an HWAssembly node keyed HARDWARE_ plus
                            ' tsid, so tsid 42 gives "HARDWARE_42". Its own contents are filled by
                            ' populateHWTreeView rather than by recursion here.
                            cNewNode = cMainNode.Nodes.Add("HARDWARE_" & .Item(j).tsid, ComponentShape.name)
                            cNewNode.DataKey = .Item(j)
                            cNewNode.Tag = "HWAssembly"
                            cNewNode.LeftImages.Add(ImageListTree.Images(8))
                            ' The check state comes from the name alone, and only a checked node
                            ' adds to m_iCountPartsToExport, so an unchecked hardware assembly is
                            ' not counted.
                            If ComponentShape.Name.ToString.StartsWith("-") Then
                                cNewNode.CheckedState = CheckState.Unchecked
                            Else
                                cNewNode.CheckedState = CheckState.Checked
                                m_iCountPartsToExport += 1
                            End If
                            populateHWTreeView(.Item(j), cNewNode, False)

                        ElseIf Utils.IsPROActiveElement(ComponentShape) Then
                            cNewNode = cMainNode.Nodes.Add("PROACTIVE_" & .Item(j).tsid, ComponentShape.name)
                            cNewNode.DataKey = .Item(j)
                            cNewNode.Tag = "PROACTIVE"
                            cNewNode.LeftImages.Add(ImageListTree.Images(10))
                            If ComponentShape.Name.ToString.StartsWith("-") Then
                                cNewNode.CheckedState = CheckState.Unchecked
                            Else
                                cNewNode.CheckedState = CheckState.Checked
                                m_iCountPartsToExport += 1
                            End If
                        Else
                            ' Architectural group shapes are dropped entirely: no node is made and
                            ' there is no recursion into their children.
                            If Not Utils.IsArchitecturalPart(.Item(j).instanceshape) Then
                                If (ComponentShape.Name.ToString.StartsWith("-") = True) Then
                                    populateTreeView(.Item(j), cMainNode, False)
                                Else
                                    populateTreeView(.Item(j), cMainNode, True)
                                End If
                                setCheckParentNodeState(cMainNode)
                            End If
                        End If

                    Else

                        If (.Item(j).InstanceShape.Type = EyeShapeTypes.triCompoundShape) Then
                            ' With bChecked false, the compound shape is renamed in the model, for
                            ' example "Shelf" becomes "-Shelf". A name that already starts with
                            ' "-" is left alone, so prefixes never stack. In VB "Not x = True"
                            ' reads as Not (x = True), because comparison binds tighter than Not.
                            If (bChecked = False) Then
                                If Not .Item(j).instanceshape.Name.ToString.StartsWith("-") = True Then
                                    .Item(j).instanceshape.Name = "-" & .Item(j).instanceshape.Name
                                End If
                            End If
                            ' PROActive compound shapes are tested before the part filters, so
                            ' they get a node even if they would also count as architectural.
                            If Utils.IsPROActiveElement(.Item(j).instanceshape) Then
                                cNewNode = cMainNode.Nodes.Add("PROACTIVE_" & .Item(j).tsid, .Item(j).instanceshape.Name)
                                cNewNode.DataKey = .Item(j)
                                cNewNode.Tag = "PROACTIVE"
                                cNewNode.LeftImages.Add(ImageListTree.Images(10))
                                If (.Item(j).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                    cNewNode.CheckedState = CheckState.Unchecked
                                Else
                                    cNewNode.CheckedState = CheckState.Checked
                                    m_iCountPartsToExport += 1
                                End If
                            Else
                                ' VB's And does not short-circuit, so both classifiers run. A
                                ' shape that is architectural or an OKEDRAFT feature element gets
                                ' no node and is not counted.
                                If Not Utils.IsArchitecturalPart(.Item(j).instanceshape) And Not Utils.IsOKEDRAFTFeaturesElement(.Item(j).instanceshape) Then
                                    cNewNode = cMainNode.Nodes.Add("PART_" & .Item(j).tsid, .Item(j).instanceshape.Name)
                                    cNewNode.LeftImages.Add(ImageListTree.Images(7))
                                    cNewNode.Tag = "Part"
                                    cNewNode.DataKey = .Item(j)
                                    If (.Item(j).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        cNewNode.CheckedState = CheckState.Unchecked
                                    Else
                                        cNewNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                End If
                            End If
                        End If
                    End If


                Next
            End With
        Else

            ' Shape branch. A suppressed shape is skipped with its whole subtree: nothing is added
            ' and no names are changed.
            If (objTShapeParent.instanceshape.suppressed = False) Then

                If Utils.IsAssemblyCabinet(objTShapeParent.instanceshape) Then
                    ' A cabinet gets its own CABINET_ node using image 2, with a DataKey but no
                    ' Tag or check state set here. Its contents are gathered in three passes over
                    ' childshapes: first panels, parts and mouldings; then hardware; then direct
                    ' compound and group children.
                    Dim cNewNode1 As UltraTreeNode = cMainNode.Nodes.Add("CABINET_" & objTShapeParent.tsid, objTShapeParent.instanceshape.Name)
                    cNewNode1.LeftImages.Add(ImageListTree.Images(2))
                    cNewNode1.DataKey = objTShapeParent
                    Dim Childs As Integer
                    Childs = objTShapeParent.childshapes.count
                    For i As Integer = 1 To Childs
                        Dim item As Object = objTShapeParent.childshapes.item(i)
                        ' Door and drawer assemblies are skipped in this first pass. The third
                        ' pass decides whether to recurse into them.
                        If Utils.IsDoorsAssembly(item.instanceshape) Then
                            Continue For
                        End If
                        If Utils.IsDrawersAssembly(item.instanceshape) Then
                            Continue For
                        End If
                        ' Each unsuppressed panel returned for this child becomes a PANEL_ node
                        ' placed directly under the cabinet node. The child itself gets no node of
                        ' its own in this pass.
                        Dim PanelCollection As ArrayList = Utils.GetTShapesPanel(item)
                        If PanelCollection.Count > 0 Then
                            For j As Integer = 0 To PanelCollection.Count - 1
                                Dim itemPanel As Object = PanelCollection.Item(j)
                                If itemPanel.instanceshape.suppressed = False Then
                                    ' The orientation chooses the icon. A value of 0 or more maps
                                    ' to image ort + 3, so ort 2 gives image 5. A negative value
                                    ' falls back to image 7, the icon parts use.
                                    Dim ort As Integer = Utils.GetPanelOrientation(itemPanel.instanceshape)
                                    'Altrimenti sulle aperture continuo ad avere -
                                    If (bChecked = False Or itemPanel.parent.instanceshape.name.ToString.StartsWith("-") = True) Then
                                        ' A panel is forced to "-" when this call is unchecked or
                                        ' when its parent's name already starts with "-". Or
                                        ' evaluates both sides, so the parent is always read, even
                                        ' when bChecked is false.
                                        If Not itemPanel.instanceshape.Name.ToString.StartsWith("-") = True Then
                                            itemPanel.instanceshape.Name = "-" & itemPanel.instanceshape.Name
                                        End If
                                    End If
                                    Dim strComponent_Name As String = itemPanel.instanceshape.Name
                                    cNewNode = cNewNode1.Nodes.Add("PANEL_" & itemPanel.tsid, strComponent_Name)
                                    cNewNode.DataKey = itemPanel
                                    cNewNode.Tag = "Panel"
                                    If Not ort < 0 Then
                                        cNewNode.LeftImages.Add(ImageListTree.Images(ort + 3))
                                    Else
                                        cNewNode.LeftImages.Add(ImageListTree.Images(7))
                                    End If

                                    If (itemPanel.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        cNewNode.CheckedState = CheckState.Unchecked
                                    Else
                                        Try

                                        Catch ex As Exception

                                        End Try
                                        cNewNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                End If
                            Next
                            ' The returned list is emptied once all its panels have nodes.
                            PanelCollection.Clear()
                        End If

                        'recuperiamo le proattive a monte della struttura
                        If Utils.IsPROActiveElement(item.instanceshape) Then
                            ' A PROActive child is placed under cMainNode, beside the cabinet
                            ' rather than inside it. Its parts are not collected, because part
                            ' gathering happens only in the Else branch.
                            cNewNode = cMainNode.Nodes.Add("PROACTIVE_" & item.tsid, item.instanceshape.Name)
                            cNewNode.DataKey = item
                            cNewNode.Tag = "PROACTIVE"
                            cNewNode.LeftImages.Add(ImageListTree.Images(10))
                            If (item.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                cNewNode.CheckedState = CheckState.Unchecked
                            Else
                                cNewNode.CheckedState = CheckState.Checked
                                m_iCountPartsToExport += 1
                            End If
                        Else

                            Dim PartCollection As ArrayList = Utils.GetTShapesParts(item)
                            If PartCollection.Count > 0 Then
                                For j As Integer = 0 To PartCollection.Count - 1
                                    Dim itemPart As Object = PartCollection.Item(j)

                                    ' A part whose parent is a hardware assembly gets no PART_
                                    ' node. Instead, a HARDWARE_ node for that parent is added
                                    ' under the cabinet at most once, because GetNodeByKey
                                    ' searches the whole TreeList. That node's contents are not
                                    ' filled here, and the forced "-" rule below does not apply to
                                    ' it.
                                    If Utils.IsAssemblyHW(itemPart.parent.instanceshape) Then
                                        Dim HW As UltraTreeNode = Nothing
                                        HW = TreeList.GetNodeByKey("HARDWARE_" & itemPart.parent.tsid)
                                        If HW Is Nothing Then
                                            cNewNode = cNewNode1.Nodes.Add("HARDWARE_" & itemPart.parent.tsid, itemPart.parent.instanceshape.name)
                                            cNewNode.DataKey = itemPart.parent
                                            cNewNode.Tag = "HWAssembly"
                                            cNewNode.LeftImages.Add(ImageListTree.Images(8))
                                            If itemPart.parent.instanceshape.Name.ToString.StartsWith("-") = True Then
                                                cNewNode.CheckedState = CheckState.Unchecked
                                            Else
                                                cNewNode.CheckedState = CheckState.Checked
                                                m_iCountPartsToExport += 1
                                            End If
                                        End If
                                    Else
                                        ' Same rule as for panels: an unchecked call or a parent
                                        ' already named with "-" forces the part's own name to
                                        ' take the prefix.
                                        If (bChecked = False Or itemPart.parent.instanceshape.name.ToString.StartsWith("-") = True) Then
                                            If Not itemPart.instanceshape.Name.ToString.StartsWith("-") = True Then
                                                itemPart.instanceshape.Name = "-" & itemPart.instanceshape.Name
                                            End If
                                        End If
                                        ' The name is read after any prefixing, so the node text
                                        ' shows the "-" exactly as the model now holds it.
                                        Dim strComponent_Name As String = itemPart.instanceshape.Name
                                        If Not Utils.IsArchitecturalPart(itemPart.instanceshape) And Not Utils.IsOKEDRAFTFeaturesElement(itemPart.instanceshape) Then

                                            cNewNode = cNewNode1.Nodes.Add("PART_" & itemPart.tsid, strComponent_Name)
                                            cNewNode.DataKey = itemPart
                                            cNewNode.Tag = "Part"
                                            cNewNode.LeftImages.Add(ImageListTree.Images(7))
                                            If (itemPart.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                                cNewNode.CheckedState = CheckState.Unchecked
                                            Else
                                                cNewNode.CheckedState = CheckState.Checked
                                                m_iCountPartsToExport += 1
                                            End If
                                        End If
                                    End If
                                Next
                                PartCollection.Clear()
                            End If
                        End If

                        'recuperiamo le modanature
                        Dim MouldingCollection As ArrayList = Utils.GetTShapesMouldings(item)
                        ' Mouldings pass through no suppression, architectural or feature filter,
                        ' unlike panels and parts. Each one becomes a MOULDING_ node with image 9
                        ' under the cabinet.
                        If MouldingCollection.Count > 0 Then
                            For j As Integer = 0 To MouldingCollection.Count - 1
                                Dim itemMoulding As Object = MouldingCollection.Item(j)
                                If (bChecked = False Or itemMoulding.parent.instanceshape.name.ToString.StartsWith("-") = True) Then
                                    If Not itemMoulding.instanceshape.Name.ToString.StartsWith("-") = True Then
                                        itemMoulding.instanceshape.Name = "-" & itemMoulding.instanceshape.Name
                                    End If
                                End If
                                Dim strComponent_Name As String = itemMoulding.instanceshape.Name
                                cNewNode = cNewNode1.Nodes.Add("MOULDING_" & itemMoulding.tsid, strComponent_Name)
                                cNewNode.DataKey = itemMoulding
                                cNewNode.Tag = "Moulding"
                                cNewNode.LeftImages.Add(ImageListTree.Images(9))
                                If (itemMoulding.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                    cNewNode.CheckedState = CheckState.Unchecked
                                Else
                                    cNewNode.CheckedState = CheckState.Checked
                                    m_iCountPartsToExport += 1
                                End If
                            Next
                            MouldingCollection.Clear()
                        End If
                    Next
                    ' Second pass. Hardware is collected from every direct child, including the
                    ' door and drawer assemblies skipped in the first pass. Here only bChecked
                    ' forces the "-" prefix; the parent's name is not consulted.
                    For i As Integer = 1 To objTShapeParent.childshapes.count
                        Dim item As Object = objTShapeParent.childshapes.item(i)
                        Dim HWCollection As ArrayList = Utils.GetTShapesHW(item)
                        If HWCollection.Count > 0 Then
                            For j As Integer = 0 To HWCollection.Count - 1
                                Dim itemPart As Object = HWCollection.Item(j)
                                If (bChecked = False) Then
                                    If Not itemPart.instanceshape.Name.ToString.StartsWith("-") = True Then
                                        itemPart.instanceshape.Name = "-" & itemPart.instanceshape.Name
                                    End If
                                End If
                                Dim strComponent_Name As String = itemPart.instanceshape.Name
                                ' Any exception while adding or filling one hardware node is
                                ' swallowed, so the remaining hardware still gets nodes. A node
                                ' that was added before the exception stays in the tree.
                                Try
                                    cNewNode = cNewNode1.Nodes.Add("HARDWARE_" & itemPart.tsid, strComponent_Name)
                                    cNewNode.DataKey = itemPart
                                    cNewNode.Tag = "HWAssembly"
                                    cNewNode.LeftImages.Add(ImageListTree.Images(8))
                                    If (itemPart.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        cNewNode.CheckedState = CheckState.Unchecked
                                    Else
                                        cNewNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                    ' populateHWTreeView receives false as its checked flag, and
                                    ' it runs only after this node's own check state and count are
                                    ' set.
                                    populateHWTreeView(itemPart, cNewNode, False)
                                Catch ex As Exception

                                End Try
                            Next
                            HWCollection.Clear()
                        End If
                    Next
                    ' Third pass over the direct children. Compound shapes become part or
                    ' PROActive leaves, and some group shapes recurse with the cabinet node as
                    ' their new parent.
                    For i As Integer = 1 To objTShapeParent.childshapes.count
                        Dim item As Object = objTShapeParent.childshapes.item(i)
                        If (item.instanceshape.Type = EyeShapeTypes.triCompoundShape) Then
                            If (bChecked = False) Then
                                If Not item.instanceshape.Name.ToString.StartsWith("-") = True Then
                                    item.instanceshape.Name = "-" & item.instanceshape.Name
                                End If
                            End If
                            'recuperiamo le proattive a monte della struttura - VECCHIO METODO PROATTIVE
                            If Utils.IsPROActiveElement(item.instanceshape) Then
                                ' The first pass may already have added a node with this same
                                ' PROACTIVE_ key under cMainNode for this child, so Exists
                                ' prevents adding it twice.
                                If Not cMainNode.Nodes.Exists("PROACTIVE_" & item.tsid) Then
                                    cNewNode = cMainNode.Nodes.Add("PROACTIVE_" & item.tsid, item.instanceshape.Name)
                                    cNewNode.DataKey = item
                                    cNewNode.Tag = "PROACTIVE"
                                    cNewNode.LeftImages.Add(ImageListTree.Images(10))
                                    If (item.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        cNewNode.CheckedState = CheckState.Unchecked
                                    Else
                                        cNewNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                End If
                            Else
                                ' Direct compound children that pass both filters become PART_
                                ' nodes under the cabinet node, not under cMainNode.
                                If Not Utils.IsArchitecturalPart(item.instanceshape) And Not Utils.IsOKEDRAFTFeaturesElement(item.instanceshape) Then
                                    cNewNode = cNewNode1.Nodes.Add("PART_" & item.tsid, item.instanceshape.Name)
                                    cNewNode.LeftImages.Add(ImageListTree.Images(7))
                                    cNewNode.Tag = "Part"
                                    cNewNode.DataKey = item
                                    If (item.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        cNewNode.CheckedState = CheckState.Unchecked
                                    Else
                                        cNewNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                End If
                            End If
                        ElseIf (item.instanceshape.Type = EyeShapeTypes.triGroupShape) Then

                            ' Nested cabinets and drawer assemblies recurse under the cabinet
                            ' node, each checked according to its own name rather than bChecked.
                            If Utils.IsAssemblyCabinet(item.instanceshape) Or Utils.IsDrawersAssembly(item.instanceshape) Then
                                If (item.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                    populateTreeView(item, cNewNode1, False)
                                Else
                                    populateTreeView(item, cNewNode1, True)
                                End If

                                setCheckParentNodeState(cNewNode1)
                            Else
                                If Utils.IsDoorsAssembly(item.instanceshape) Then
                                    ' A door assembly is recursed only if it has children and its
                                    ' first child is not a hardware assembly. Children after the
                                    ' first are not tested.
                                    If item.childshapes.count > 0 Then
                                        If Not Utils.IsAssemblyHW(item.childshapes.item(1).instanceshape) Then
                                            If (item.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                                populateTreeView(item, cNewNode1, False)
                                            Else
                                                populateTreeView(item, cNewNode1, True)
                                            End If
                                            setCheckParentNodeState(cNewNode1)
                                        End If
                                    End If
                                Else
                                    ' For any other group, bDrawerCheck ends true only if no
                                    ' compound child exists and at least one group child is not
                                    ' hardware. For example, children [HW group, plain group] give
                                    ' true, while [plain group, compound] first set true, then
                                    ' meet the compound, reset to false and exit.
                                    Dim bDrawerCheck As Boolean = False
                                    For iii As Integer = 1 To item.childshapes.count
                                        Dim itemsub As Object = item.childshapes(iii)
                                        If itemsub.InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                                            bDrawerCheck = False
                                            Exit For
                                        End If
                                        If itemsub.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                                            If Not Utils.IsAssemblyHW(itemsub.instanceshape) Then
                                                bDrawerCheck = True
                                            End If
                                        End If
                                    Next
                                    ' Each non-hardware group child is recursed separately under
                                    ' the cabinet node, so the wrapping group itself never gets a
                                    ' node.
                                    If bDrawerCheck Then
                                        For iii As Integer = 1 To item.childshapes.count
                                            Dim itemsub As Object = item.childshapes(iii)
                                            If (itemsub.InstanceShape.Type = EyeShapeTypes.triGroupShape) Then
                                                If Not Utils.IsAssemblyHW(itemsub.instanceshape) Then
                                                    If (itemsub.instanceshape.Name.ToString.StartsWith("-") = True) Then
                                                        populateTreeView(itemsub, cNewNode1, False)
                                                    Else
                                                        populateTreeView(itemsub, cNewNode1, True)
                                                    End If
                                                    setCheckParentNodeState(cNewNode1)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Called once more after all three passes, when every node under the cabinet
                    ' node exists.
                    setCheckParentNodeState(cNewNode1)
                Else

                    ' A shape that is not a cabinet gets no node of its own; its children are
                    ' added directly under cMainNode. Unlike the container branch, hardware nodes
                    ' are guarded by Exists, other groups recurse only if not suppressed, and
                    ' compound shapes are checked for suppression and can become PANEL_ nodes.
                    With objTShapeParent.childshapes
                        For i As Integer = 1 To .Count
                            If (.Item(i).InstanceShape.Type = EyeShapeTypes.triGroupShape) Then
                                Dim ComponentShape As Object
                                ComponentShape = .Item(i).InstanceShape
                                If Utils.IsAssemblyCabinet(ComponentShape) Then
                                    If (.Item(i).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        populateTreeView(.Item(i), cMainNode, False)
                                    Else
                                        ' bChecked is passed through here, so an unchecked parent
                                        ' keeps a nested cabinet unchecked even when the cabinet's
                                        ' own name has no "-".
                                        populateTreeView(.Item(i), cMainNode, bChecked)
                                    End If
                                    setCheckParentNodeState(cMainNode)

                                ElseIf Utils.IsAssemblyHW(ComponentShape) Then
                                    ' The Exists check runs only against cMainNode's direct
                                    ' children, not the whole tree. When the node already exists,
                                    ' the assembly is neither counted nor filled again.
                                    If Not cMainNode.Nodes.Exists("HARDWARE_" & .Item(i).tsid) Then
                                        cNewNode = cMainNode.Nodes.Add("HARDWARE_" & .Item(i).tsid, ComponentShape.name)
                                        cNewNode.DataKey = .Item(i)
                                        cNewNode.Tag = "HWAssembly"
                                        cNewNode.LeftImages.Add(ImageListTree.Images(8))
                                        If .Item(i).instanceshape.Name.ToString.StartsWith("-") = True Then
                                            cNewNode.CheckedState = CheckState.Unchecked
                                        Else
                                            cNewNode.CheckedState = CheckState.Checked
                                            m_iCountPartsToExport += 1
                                        End If
                                        populateHWTreeView(.Item(i), cNewNode, False)
                                    End If
                                ElseIf Utils.IsPROActiveElement(ComponentShape) Then
                                    cNewNode = cMainNode.Nodes.Add("PROACTIVE_" & .Item(i).tsid, ComponentShape.Name)
                                    cNewNode.DataKey = .Item(i)
                                    cNewNode.Tag = "PROACTIVE"
                                    cNewNode.LeftImages.Add(ImageListTree.Images(10))
                                    If (ComponentShape.Name.ToString.StartsWith("-") = True) Then
                                        cNewNode.CheckedState = CheckState.Unchecked
                                    Else
                                        cNewNode.CheckedState = CheckState.Checked
                                        m_iCountPartsToExport += 1
                                    End If
                                ElseIf (ComponentShape.suppressed = False) Then
                                    If (.Item(i).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                        populateTreeView(.Item(i), cMainNode, False)
                                    Else
                                        populateTreeView(.Item(i), cMainNode, True)
                                    End If
                                    setCheckParentNodeState(cMainNode)
                                End If
                            Else
                                If (.Item(i).instanceshape.Type = EyeShapeTypes.triCompoundShape) Then
                                    If (.Item(i).instanceshape.suppressed = False) Then
                                        If (bChecked = False) Then
                                            If Not .Item(i).instanceshape.Name.ToString.StartsWith("-") = True Then
                                                .Item(i).instanceshape.Name = "-" & .Item(i).instanceshape.Name
                                            End If
                                        End If
                                        If Not Utils.IsArchitecturalPart(.Item(i).instanceshape) And Not Utils.IsOKEDRAFTFeaturesElement(.Item(i).instanceshape) Then
                                            ' Panels are recognised here by IsShapeAPanel and use
                                            ' the same orientation-to-icon mapping as the cabinet
                                            ' pass. Among non-panels, PROActive elements are
                                            ' tested first, and any other shape falls back to a
                                            ' PART_ node.
                                            If Utils.IsShapeAPanel(.Item(i).instanceshape) Then
                                                Dim ort As Integer = Utils.GetPanelOrientation(.Item(i).instanceshape)
                                                Dim strComponent_Name As String = .Item(i).instanceshape.Name
                                                cNewNode = cMainNode.Nodes.Add("PANEL_" & .Item(i).tsid, strComponent_Name)
                                                cNewNode.DataKey = .Item(i)
                                                cNewNode.Tag = "Panel"
                                                If Not ort < 0 Then
                                                    cNewNode.LeftImages.Add(ImageListTree.Images(ort + 3))
                                                Else
                                                    cNewNode.LeftImages.Add(ImageListTree.Images(7))
                                                End If
                                                If (.Item(i).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                                    cNewNode.CheckedState = CheckState.Unchecked
                                                Else
                                                    cNewNode.CheckedState = CheckState.Checked
                                                    m_iCountPartsToExport += 1
                                                End If
                                            Else
                                                If Utils.IsPROActiveElement(.Item(i).instanceshape) Then
                                                    cNewNode = cMainNode.Nodes.Add("PROACTIVE_" & .Item(i).tsid, .Item(i).instanceshape.Name)
                                                    cNewNode.DataKey = .Item(i)
                                                    cNewNode.Tag = "PROACTIVE"
                                                    cNewNode.LeftImages.Add(ImageListTree.Images(10))
                                                    If (.Item(i).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                                        cNewNode.CheckedState = CheckState.Unchecked
                                                    Else
                                                        cNewNode.CheckedState = CheckState.Checked
                                                        m_iCountPartsToExport += 1
                                                    End If
                                                Else
                                                    cNewNode = cMainNode.Nodes.Add("PART_" & .Item(i).tsid, .Item(i).instanceshape.Name)
                                                    cNewNode.LeftImages.Add(ImageListTree.Images(7))
                                                    cNewNode.Tag = "Part"
                                                    cNewNode.DataKey = .Item(i)
                                                    If (.Item(i).instanceshape.Name.ToString.StartsWith("-") = True) Then
                                                        cNewNode.CheckedState = CheckState.Unchecked
                                                    Else
                                                        cNewNode.CheckedState = CheckState.Checked
                                                        m_iCountPartsToExport += 1
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End With
                End If


            End If




        End If

    End Sub

#End Region

#End Region

End Class
