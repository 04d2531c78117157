' Shows a dialog that lists the hardware fitted to a selected panel, and lets the user select,
' suppress or unsuppress those elements in the active scene document. StartElaboration stores the
' chosen tree shape, clears the scene selection and opens dlgListHWOnPanel owned by the host frame
' window, passing it this object. PopulateHWTreeView rebuilds the tree from the stored shape. It
' gathers hardware from sibling group shapes and from drill holes under the shape, and groups each
' element by its BOM name. The stored shape is the only state shared between calls, so the tree is
' built only after StartElaboration has run.
Imports interop.ValvaVik


Public Class ListHWOnPanel
    Dim m_objICPage As Object
    Dim m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' Tree shape set by StartElaboration and read by PopulateHWTreeView; it stays Nothing until
    ''' StartElaboration gets a non-null shape.
    ''' </summary>
    Dim m_objTShapeSelPart As Object
    Public Sub New(ByVal cIZBaseApp As IZBaseApp, ByVal objPage As Object)
        m_cIZBaseApp = cIZBaseApp
        m_objICPage = objPage

    End Sub
    Public ReadOnly Property IZBaseApp() As IZBaseApp
        Get
            Return m_cIZBaseApp
        End Get
    End Property
    Public Sub StartElaboration(ByVal objTShapePart As Object)
        ' A Nothing shape returns at once, before the selection is cleared or the dialog opens.
        If objTShapePart Is Nothing Then Exit Sub
        ClearSelection()

        m_objTShapeSelPart = objTShapePart
        ' The frame handle is wrapped so that the modeless dialog is shown as owned by the
        ' application window.
        Dim hWnd As Integer = m_cIZBaseApp.Frame.HWND
        Dim win = New Win32HWNDWrapper(CType(hWnd, IntPtr))
        Dim frmDialog As New dlgListHWOnPanel
        frmDialog.ListHWOnPanel = Me
        frmDialog.Show(win)
        Return

    End Sub
    Public Sub PopulateHWTreeView(ByVal cTreeView As Infragistics.Win.UltraWinTree.UltraTree)
        ' Clearing first makes repeated calls rebuild the tree instead of appending duplicate
        ' panel nodes.
        cTreeView.Nodes.Clear()
        PopulatePanelNode(m_objTShapeSelPart, cTreeView)

    End Sub
    Public Sub ClearSelection()
        Dim cIZSceneDoc As IZSceneDoc = CType(m_cIZBaseApp.ActiveDoc(), IZSceneDoc)

        Dim cIZSelectionMgr As IZSelectionMgr = cIZSceneDoc.SelectionMgr
        cIZSelectionMgr.RemoveAllFromSelection()
        cIZSceneDoc.Redraw()

    End Sub


    Public Sub SelectElement(ByVal iID As Integer)
        Dim cIZSceneDoc As IZSceneDoc = CType(m_cIZBaseApp.ActiveDoc(), IZSceneDoc)

        Dim cIZSelectionMgr As IZSelectionMgr = cIZSceneDoc.SelectionMgr
        Dim cIZSceneDocUtil = CType(cIZSceneDoc, IZSceneDocUtility)
        ' An ID with no matching element is ignored, so the selection is left unchanged.
        Dim cIZElem = cIZSceneDocUtil.GetElementById(iID)
        If Not cIZElem Is Nothing Then
            cIZSelectionMgr.AddElementToSelection(cIZElem, True)
        End If

    End Sub

    ''' <summary>
    ''' First pass: each selected element takes the new suppress state, and an unsuppressed element
    ''' also clears the suppression of its ancestors. When suppressing, a second pass suppresses a
    ''' selected element's direct parent once all of that parent's non-wire children are suppressed.
    ''' Example: a parent holding parts P1 and P2 and one wire; suppressing both parts suppresses
    ''' the parent, but suppressing only P1 does not.
    ''' </summary>
    Public Sub SuppressSelection(ByVal bState As Boolean)
        Dim cIZSceneDoc As IZSceneDoc = CType(m_cIZBaseApp.ActiveDoc(), IZSceneDoc)
        Dim cSelectionMgr As IZSelectionMgr = cIZSceneDoc.SelectionMgr
        ' With nothing selected the method returns before the redraw.
        If Not cSelectionMgr.SelectionsAvailable Then Exit Sub
        Dim cSelArray = cSelectionMgr.GetSelectedElements()
        If cSelArray Is Nothing Then Exit Sub
        If cSelArray.length <= 0 Then Exit Sub
        For i As Integer = 0 To (cSelArray.length - 1)
            Dim cIZElement As IZElement = cSelArray(i)
            cIZElement.SetSuppressState(bState)
            If bState = False Then
                UnsuppressParents(cIZElement)
            End If
        Next
        ' This pass runs after every selected element has its new state, so that a parent whose
        ' children are all in the selection sees them all suppressed.
        If bState Then
            For i As Integer = 0 To (cSelArray.length - 1)
                Dim cIZElement As IZElement = cSelArray(i)
                Dim cIZElementParent As IZElement = cIZElement.GetParent
                If Not cIZElementParent.GetStateStatus(eZElementState.Z_SUPPRESSED) Then
                    Dim bSuppTotAssemblies As Boolean = False
                    Dim cIZElementColl = cIZElementParent.GetChildren
                    For ii As Integer = 0 To (cIZElementColl.length - 1)

                        Dim cIZElementChild As IZElement = cIZElementColl(ii)
                        ' Wires and wire parts do not count, so they alone never keep a parent
                        ' unsuppressed.
                        If Not cIZElementChild.Type = eZElementType.Z_ELEMENT_WIRE_PART And
                        Not cIZElementChild.Type = eZElementType.Z_ELEMENT_WIRE Then
                            If Not cIZElementChild.GetStateStatus(eZElementState.Z_SUPPRESSED) Then
                                bSuppTotAssemblies = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not bSuppTotAssemblies Then
                        cIZElementParent.SetSuppressState(True)
                    End If
                End If
            Next
        End If
        cIZSceneDoc.Redraw()
        Return

    End Sub

    ''' <summary>
    ''' Walks up from the element's parent until an element of type Z_ELEMENT_UNKNOWN. It suppresses
    ''' each ancestor whose non-wire children are all suppressed, and recurses from any ancestor it
    ''' has just suppressed. Any exception ends the walk without a report.
    ''' </summary>
    Private Sub SuppressParent(ByVal cIZElement As IZElement)

        Dim cIZElementParent = cIZElement.GetParent
        Try
            While True
                If cIZElementParent.Type = eZElementType.Z_ELEMENT_UNKNOWN Then Exit While
                If Not cIZElementParent.GetStateStatus(eZElementState.Z_SUPPRESSED) Then
                    Dim bSuppTotAssemblies As Boolean = False
                    Dim cIZElementColl = cIZElementParent.GetChildren
                    For ii As Integer = 0 To (cIZElementColl.length - 1)

                        Dim cIZElementChild As IZElement = cIZElementColl(ii)
                        If Not cIZElementChild.Type = eZElementType.Z_ELEMENT_WIRE_PART And
                        Not cIZElementChild.Type = eZElementType.Z_ELEMENT_WIRE Then
                            If Not cIZElementChild.GetStateStatus(eZElementState.Z_SUPPRESSED) Then
                                bSuppTotAssemblies = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not bSuppTotAssemblies Then
                        cIZElementParent.SetSuppressState(True)
                        SuppressParent(cIZElementParent)

                    End If
                End If
                cIZElementParent = cIZElementParent.GetParent
            End While
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Unsuppresses the direct parent and each further ancestor. It stops when the next ancestor
    ''' has type Z_ELEMENT_UNKNOWN, and that element is left untouched. An exception while climbing
    ''' ends the loop without a report.
    ''' </summary>
    Private Sub UnsuppressParents(ByVal cIZElement As IZElement)
        Dim cIZElementParent = cIZElement.GetParent
        Try
            While True
                cIZElementParent.SetSuppressState(False)
                cIZElementParent = cIZElementParent.GetParent
                If cIZElementParent.Type = eZElementType.Z_ELEMENT_UNKNOWN Then Exit While

            End While
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws on two sources. The first is group shapes among the selected shape's siblings that
    ''' Utils.IsAssemblyHW accepts, whose child shapes are converted to elements. The second is
    ''' drill-hole IDs found under the selected shape's own children. The panel node is created only
    ''' when one of these finds something, so a panel with no hardware leaves the tree empty.
    ''' </summary>
    Private Sub PopulatePanelNode(ByVal objTShapeSel As Object, ByVal cTreeView As Infragistics.Win.UltraWinTree.UltraTree)
        Dim objTShapePanel = objTShapeSel.parent
        Dim cPanelNode = CType(Nothing, Infragistics.Win.UltraWinTree.UltraTreeNode)
        ' Child shape collections here are indexed from 1.
        For i As Integer = 1 To objTShapePanel.childshapes.count
            Dim objTShape = objTShapePanel.childshapes.item(i)
            If objTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                If Utils.IsAssemblyHW(objTShape.InstanceShape) Then
                    ' The panel node is keyed "ID_" plus the shape's tsid and is created once,
                    ' shared by both passes.
                    If cPanelNode Is Nothing Then
                        cPanelNode = cTreeView.Nodes.Add("ID_" & objTShapeSel.tsid, objTShapeSel.instanceshape.name)
                        cPanelNode.LeftImages.Add(My.Resources.tree_base)
                        cPanelNode.Expanded = True
                    End If
                    For ii As Integer = 1 To objTShape.childshapes.count
                        Dim objTShapeHW = objTShape.childshapes.item(ii)
                        Dim cIZHWElemnt = Utils.XFormTShapeToIZElement(objTShapeHW)

                        If Not cIZHWElemnt Is Nothing Then
                            PopulateHWNodes(cPanelNode, cIZHWElemnt)
                        End If
                    Next
                End If
            End If
        Next
        Dim cList As New List(Of Integer)
        GetListOfDrillingElements(objTShapeSel.ChildShapes, cList)
        If cList.Count > 0 Then
            If cPanelNode Is Nothing Then
                cPanelNode = cTreeView.Nodes.Add("ID_" & objTShapeSel.tsid, objTShapeSel.instanceshape.name)
                cPanelNode.LeftImages.Add(My.Resources.tree_base)
                cPanelNode.Expanded = True

            End If
            For i As Integer = 0 To cList.Count - 1
                ' IDs that already have a node with that key are skipped, since leaf nodes are
                ' keyed by element Id.
                Dim xNodo = cTreeView.GetNodeByKey(cList(i))
                If xNodo Is Nothing Then
                    ' Any failure while looking up, climbing or converting skips this ID only.
                    Try
                        Dim objTShapeHW = objTShapeSel.LookupTreeShape(cList(i))
                        If Not objTShapeHW Is Nothing Then
                            Dim objTShapeParent = objTShapeHW.parent
                            ' Climbs from the hole's parent until a shape that IsHardwareAssembly
                            ' accepts, or until the next parent is not a group shape or cannot be
                            ' read. Example: hole under group G, under hardware group A: G fails
                            ' the test, the walk moves to A, A is a group, the loop repeats and
                            ' stops at A. A is then converted.
                            While True
                                If Not IsHardwareAssembly(objTShapeParent) Then
                                    objTShapeParent = objTShapeParent.parent
                                    Try
                                        If Not objTShapeParent.instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then
                                            Exit While
                                        End If

                                    Catch ex As Exception
                                        Exit While
                                    End Try
                                Else
                                    Exit While
                                End If
                            End While
                            Dim cIZHWElemnt = Utils.XFormTShapeToIZElement(objTShapeParent)
                            If Not cIZHWElemnt Is Nothing Then
                                PopulateHWNodes(cPanelNode, cIZHWElemnt)
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Only assemblies produce nodes. If GetExpansionStateInBOM returns False, the assembly is
    ''' added as one entry. Otherwise its part children are added one by one, and child assemblies
    ''' are handled by the same rule recursively. Other child types are ignored.
    ''' </summary>
    Private Sub PopulateHWNodes(ByVal cPanelNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal cIZHWAssElm As IZElement)
        If cIZHWAssElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZAssembly As IZAssembly = cIZHWAssElm
            Dim bExpansionState As Boolean
            If Not cIZAssembly.GetExpansionStateInBOM(bExpansionState) Then
                AddPartHWToNode(cPanelNode, cIZHWAssElm)
                Exit Sub
            End If
            Dim cIZElementColl = cIZHWAssElm.GetChildren
            For i As Integer = 0 To (cIZElementColl.length - 1)
                Dim cIZElement As IZElement = cIZElementColl(i)

                If cIZElement.Type = eZElementType.Z_ELEMENT_PART Then
                    AddPartHWToNode(cPanelNode, cIZElement)
                ElseIf cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cIZAssembly = cIZElement
                    If Not cIZAssembly.GetExpansionStateInBOM(bExpansionState) Then
                        AddPartHWToNode(cPanelNode, cIZElement)
                    Else
                        PopulateHWNodes(cPanelNode, cIZElement)
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Groups elements under a child node of the panel named by BOM part number and description,
    ''' joined by "-". It falls back to the element name when the part number is empty. Each element
    ''' becomes a leaf keyed by its Id. Example: two parts with Ids 12 and 15, part number "X1" and
    ''' description "Screw" share group "X1-Screw" with two leaves, and the group Tag becomes
    ''' "12;15".
    ''' </summary>
    Private Sub AddPartHWToNode(ByVal cPanelNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal cIZHWElm As IZElement)
        Dim sName As String = cIZHWElm.Name
        If cIZHWElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZAssembly As IZAssembly = cIZHWElm
            If Not cIZAssembly.BOMPartNumber = "" Then
                sName = cIZAssembly.BOMPartNumber & "-" & cIZAssembly.BOMDescription
            End If
        ElseIf cIZHWElm.Type = eZElementType.Z_ELEMENT_PART Then
            Dim cIZPart As IZPart = cIZHWElm
            If Not cIZPart.BOMPartNumber = "" Then
                sName = cIZPart.BOMPartNumber & "-" & cIZPart.BOMDescription
            End If
        End If
        ' The group name is also the group node's key, so elements with equal names share one
        ' group.
        If Not cPanelNode.Nodes.Exists(sName) Then
            Dim cNodeParent = cPanelNode.Nodes.Add(sName, sName)
            cNodeParent.LeftImages.Add(My.Resources.HWL_object)

            Dim cNode = cNodeParent.Nodes.Add(cIZHWElm.Id, cIZHWElm.Name)

            cNode.LeftImages.Add(My.Resources.HW_object)
            cNode.Tag = cIZHWElm.Id
            cNodeParent.Tag = cIZHWElm.Id
        Else
            Dim iIndex = cPanelNode.Nodes.IndexOf(sName)
            If iIndex >= 0 Then
                Dim cNodeParent = CType(cPanelNode.Nodes.Item(iIndex), Infragistics.Win.UltraWinTree.UltraTreeNode)
                Dim cNode = cNodeParent.Nodes.Add(cIZHWElm.Id, cIZHWElm.Name)
                cNode.LeftImages.Add(My.Resources.HW_object)
                cNode.Tag = cIZHWElm.Id
                ' The group Tag collects every member Id, separated by semicolons, in order of
                ' addition.
                cNodeParent.Tag &= (";" & cIZHWElm.Id)

            End If
        End If


    End Sub
    ''' <summary>
    ''' Recurses into group and compound shapes and inspects every other shape with a positive type
    ''' and at least one variable component. Such a shape is taken when its name, after the "#1",
    ''' "#2" and "#3" markers are removed, starts with HOLE_HWDRILL in any case. Its first variable
    ''' component must also be named "HWDrillHole" or "PRODrillHole". The number variable of that
    ''' component is then appended as an ID; duplicates are not filtered here.
    ''' </summary>
    Private Sub GetListOfDrillingElements(ByVal pChildShapes As Object, ByVal cListID As List(Of Integer))
        If pChildShapes Is Nothing Then Exit Sub
        For i As Integer = 1 To pChildShapes.Count
            If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                GetListOfDrillingElements(pChildShapes.Item(i).ChildShapes, cListID)
            Else
                If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    GetListOfDrillingElements(pChildShapes.Item(i).ChildShapes, cListID)
                Else
                    If pChildShapes.Item(i).InstanceShape.Type > 0 Then
                        If pChildShapes.Item(i).InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

                            Dim objShape = pChildShapes.Item(i)
                            Dim objVariable = objShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                            Dim sChild As String = pChildShapes.Item(i).InstanceShape.name
                            ' Example: "Hole_HWDrill#2" becomes "Hole_HWDrill", which matches once
                            ' upper-cased.
                            sChild = sChild.Replace("#1", "")
                            sChild = sChild.Replace("#2", "")
                            sChild = sChild.Replace("#3", "")
                            If sChild.ToUpper.StartsWith("HOLE_HWDRILL") Then

                                If objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWDrillHole" _
                                    Or objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PRODrillHole" Then
                                    Dim id As Integer = objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value
                                    cListID.Add(id)

                                End If
                            End If

                        End If
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Returns True when the shape's first variable component is named "HWComponent" or
    ''' "HWAssembly". A shape with no variable components, or any exception while reading one, gives
    ''' False.
    ''' </summary>
    Private Function IsHardwareAssembly(ByVal objTreeShape) As Boolean

        Try
            If objTreeShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim objVariable = objTreeShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                If objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent" _
                            Or objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWAssembly" Then
                    Return True
                End If
            End If
        Catch ex As Exception

        End Try
        Return False

    End Function

End Class
