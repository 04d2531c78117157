' Fills the hardware tree from the shape under analysis and reacts to tree and configuration-tab
' selection by loading the chosen hardware assembly into m_cHardware and laying out the form for
' one or several configurations. populateTreeHW reads hardware IDs stored in numbered variables of
' a compound shape, or walks group shapes through populateTreeHWAssembly. Each node key is "ID_"
' plus the shape tsid, and TreeHW_AfterSelect strips that prefix to find the shape again.
' Configuration tabs map by index onto m_cHardware.Configurations, and UpdateDialogByConfig copies
' one configuration into the controls. The flags m_bDontUpdateGrid, m_bDontUpdateItems and
' m_bOnInit are set while controls are filled in bulk and cleared afterwards.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports GARDENIADrill.Drill
Imports DordaTra
Imports SollaTra.clsHardware

Partial Public Class dlgHWPlacement
    Inherits System.Windows.Forms.Form

#Region "TREE HW Functions"
    ''' <summary>
    ''' Returns True once at least one node has been added. On a compound shape, positive values in
    ''' variables 2000 to 2099 are hardware IDs: an ID found among the parent's children becomes a
    ''' node, and an ID not found is reset to -1 and its drill shapes are removed. On a group shape
    ''' the work is passed to populateTreeHWAssembly. Any exception is swallowed, so the result is
    ''' whatever was set before it.
    ''' </summary>
    Private Function populateTreeHW() As Boolean
        ' Inserted at position 1 when not already present.
        If Not ComboConfig.Items.Contains(My.Resources.SN_CONFIGURATIONFROMELEMENT) Then ComboConfig.Items.Insert(1, My.Resources.SN_CONFIGURATIONFROMELEMENT)
        ' Clearing first keeps repeated calls from adding the same nodes twice.
        TreeHW.Nodes.Clear()
        Dim bAtLeastOne As Boolean = False
        Try
            If Not m_objTShapeToAnalyze Is Nothing Then
                'Check if selected shape is hardware
                If m_objTShapeToAnalyze.instanceshape.type = EyeShapeTypes.triCompoundShape Then
                    'Check if it has variables. If so, check if it has children. If not, then it's an hardware we can edit
                    If m_objTShapeToAnalyze.instanceshape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                        Dim objVariableComponent As Object = Nothing
                        objVariableComponent = m_objTShapeToAnalyze.instanceshape.Components(EyeShapeComponentTypes.triVariable)(1)
                        ' Slots 2000 to 2099 are scanned in order. For example, values 15, -1, 22,
                        ' 0 give a node for 15, skip the -1, give a node for 22, then stop at the
                        ' 0.
                        For i = 0 To 99
                            If objVariableComponent.Variable(EyeVariableComponentVariables.triNumber, 2000 + i).value > 0 Then
                                Dim nID As Int64 = objVariableComponent.Variable(EyeVariableComponentVariables.triNumber, 2000 + i).value
                                Dim objTShape As Object = Nothing
                                ' The parts are looked up among the siblings of the compound
                                ' shape, that is, in its parent's children.
                                objTShape = m_cHardware.findTShapePartInAssembly(m_objTShapeToAnalyze.Parent.ChildShapes, 1, nID)
                                If (objTShape Is Nothing) Then
                                    'As this is a new function, if the drill is not present in I-CAD we assume the old version had a bug. We remove them to make user input legit.
                                    objVariableComponent.Variable(EyeVariableComponentVariables.triNumber, 2000 + i).value = -1
                                    ' A drill object is created only to remove the drill shapes
                                    ' tied to the stale ID.
                                    Dim cDrill As GARDENIADrill.Drill = New GARDENIADrill.Drill
                                    cDrill.RemoveUnusedDrillShapes(m_objTShapeToAnalyze, nID)
                                Else
                                    'ADD NODE TO TREE INTO GROUP
                                    Dim nodeTree As Infragistics.Win.UltraWinTree.UltraTreeNode
                                    ' TreeHW_AfterSelect strips the three-character "ID_" prefix
                                    ' with Substring(3), so the two must be changed together.
                                    nodeTree = TreeHW.Nodes.Add("ID_" & objTShape.tsid, objTShape.instanceshape.name)
                                    nodeTree.LeftImages.Add(ImageListTree.Images(0))
                                    bAtLeastOne = True
                                End If
                            ElseIf objVariableComponent.Variable(EyeVariableComponentVariables.triNumber, 2000 + i).value = 0 Then
                                ' A zero value marks the end of the ID list; any later slots are
                                ' not read.
                                Exit For
                            End If
                        Next i
                    End If
                ElseIf m_objTShapeToAnalyze.instanceshape.type = EyeShapeTypes.triGroupShape Then
                    ' A group shape is searched recursively, and its result replaces the False
                    ' default.
                    bAtLeastOne = populateTreeHWAssembly(m_objTShapeToAnalyze.ChildShapes)
                End If
            End If
        Catch ex As Exception

        End Try
        Return bAtLeastOne
    End Function

    ''' <summary>
    ''' Walks the child shapes recursively. A group that IsAssemblyHW reports as hardware becomes a
    ''' node and is not descended into; any other group is descended into; non-group children are
    ''' ignored. On Error Resume Next lets a failing child continue with the next statement instead
    ''' of aborting the walk.
    ''' </summary>
    Private Function populateTreeHWAssembly(ByVal pChildShapes As Object) As Boolean
        Dim bAtLeastOne As Boolean = False
        On Error Resume Next
        If Not pChildShapes Is Nothing Then
            Dim tShape As Object
            For Each tShape In pChildShapes
                'Check if current selected object is an assembly of components
                If tShape.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                    If Not m_cHardware.IsAssemblyHW(tShape.InstanceShape) Then
                        ' Or is not short-circuit, so the recursive call always runs, and a True
                        ' from an earlier sibling is kept.
                        bAtLeastOne = bAtLeastOne Or populateTreeHWAssembly(tShape.ChildShapes)
                    Else
                        Dim nodeTree As Infragistics.Win.UltraWinTree.UltraTreeNode
                        nodeTree = TreeHW.Nodes.Add("ID_" & tShape.tsid, tShape.instanceshape.name)
                        nodeTree.LeftImages.Add(ImageListTree.Images(0))
                        bAtLeastOne = True
                    End If
                End If
            Next
        End If
        ' Normal error handling is restored before the result is returned.
        On Error GoTo 0
        populateTreeHWAssembly = bAtLeastOne
    End Function

    ''' <summary>
    ''' Runs before the selection changes and before AfterSelect loads the new assembly, so it
    ''' places components for the hardware currently held in m_cHardware. With a single
    ''' configuration it does this only when preview is off; with several configurations it always
    ''' does.
    ''' </summary>
    Private Sub TreeHW_BeforeSelect(sender As Object, e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles TreeHW.BeforeSelect
        '--------- TREE VIEW SELECTION ------
        If m_cHardware Is Nothing Then Exit Sub
        If m_cHardware.Configurations.Count = 1 Then
            If TogglePreview.Checked = False Then
                m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked, 0)
            End If
        Else
            m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked, 0)
        End If
    End Sub

    ''' <summary>
    ''' Turns the selected key back into a shape ID and finds the shape: among the parent's children
    ''' for a compound shape, among its own children otherwise. It then calls EditHWAssembly and
    ''' lays out the form in one of three ways: a grid when there are several configurations and the
    ''' first has NotInGrid False, tabs when that first configuration has NotInGrid True, and plain
    ''' fields for a single configuration. Afterwards it shows either the vertex-origin or the
    ''' edge-origin controls. Failure or any exception disables the editing controls.
    ''' </summary>
    Private Sub TreeHW_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeHW.AfterSelect
        '--------- TREE VIEW SELECTION ------
        If e.NewSelections.Count = 0 Then Exit Sub
        Dim objTShape As Object = Nothing
        ' Val returns 0 for non-numeric text. For example, "ID_42" becomes "42" and then 42.
        Dim strID As String = e.NewSelections.Item(0).Key.Substring(3)
        Dim nID As Int64 = Val(strID)
        ' An ID of 0 leaves objTShape Nothing, which leads to the disabled state below.
        If nID > 0 Then
            'Speed it up we'll read the tree only one time
            If m_objTShapeToAnalyze.instanceshape.type = EyeShapeTypes.triCompoundShape Then
                objTShape = Utils.findTShapeInScene(m_objTShapeToAnalyze.parent.ChildShapes, nID)
            Else
                objTShape = Utils.findTShapeInScene(m_objTShapeToAnalyze.ChildShapes, nID)
            End If
        End If
        If Not objTShape Is Nothing Then
            Try
                If m_cHardware.EditHWAssembly(objTShape) Then
                    setEnableStateOfDialogItems(True)
                    ' Both flags are raised before controls are refilled.
                    m_bDontUpdateGrid = True
                    m_bDontUpdateItems = True
                    'ONLY IF WE HAVE MULTIPLE CONFIG
                    If m_cHardware.Configurations.Count > 1 Then
                        'SAVE ALL CONFIGURATION AFTER NEW POPULATION IF WE CHECK IF THE OLD CONFIGURATIONS ARE STILL PRESENT IN THE NEW FROM HW COMPONENT
                        Dim strHWFolder As String = Utils.GetLibraryFolder()
                        ' A trailing backslash is added so the concatenation gives
                        ' <library>\Hardware\Models\.
                        If Not strHWFolder.EndsWith("\") Then strHWFolder = strHWFolder & "\"
                        Dim strHardwareModelPath As String = strHWFolder & "Hardware\Models\"
                        For iConfLoop = 0 To m_cHardware.Configurations.Count - 1
                            Dim pHWConfig As HWConfiguration = m_cHardware.Configurations.Item(iConfLoop)
                            ' The model is expected at Models\HWDir\HWFileName. Each configuration
                            ' whose file is missing is saved to the library.
                            If Not My.Computer.FileSystem.FileExists(strHardwareModelPath & pHWConfig.HWDir & "\" & pHWConfig.HWFileName) Then
                                'TRY TO SAVE ON LIBRARY OF HW
                                m_cHardware.SaveHWElementInLibrary(pHWConfig.HWDir, pHWConfig.HWFileName)
                            Else 'Already present
                            End If
                        Next

                        Dim confMain As HWConfiguration = m_cHardware.Configurations.Item(0)

                        ' NotInGrid of the first configuration alone chooses between grid layout
                        ' and tab layout.
                        If Not confMain.NotInGrid Then
                            ' A MaximumSize of 0,0 removes the maximum limit, and the minimum
                            ' height of 620 together with the height assignment sets the grid
                            ' layout height.
                            Me.MaximumSize = New Size(0, 0)
                            Me.MinimumSize = New Size(Me.Width, 620)
                            Me.Height = 620
                            m_bDontUpdateGrid = True
                            ' The grid is initialised, then filled, and then items are
                            ' repositioned around it, in this order.
                            initGridConfig()
                            populateGridConfigs()
                            SetItemsPositionForConfig()
                            If Not ComboConfig.Items.Contains(My.Resources.SN_CONFIGURATIONFROMELEMENT) Then ComboConfig.Items.Insert(1, My.Resources.SN_CONFIGURATIONFROMELEMENT)
                            ComboConfig.SelectedItem = My.Resources.SN_CONFIGURATIONFROMELEMENT
                            m_bDontUpdateGrid = False
                            ' In grid mode the placement group, tabs and configuration buttons are
                            ' disabled.
                            GroupPlacement.Enabled = False
                            TabConfigs.Enabled = False
                            BtnNewConf.Enabled = False
                            BtnRemoveConf.Enabled = False

                        Else
                            'REINIT TAB
                            Try : TabConfigs.TabPages.Clear() : Catch ex As Exception : End Try
                            ' One tab is created per configuration, labelled Conf:1 to Conf:n, so
                            ' tab index i corresponds to Configurations(i).
                            For iLoop = 0 To m_cHardware.Configurations.Count - 1
                                Dim confMain1 As HWConfiguration = m_cHardware.Configurations.Item(iLoop)
                                TabConfigs.TabPages.Add("Conf:" & iLoop + 1)
                            Next
                            BtnRemoveConf.Enabled = True
                            txtConfigName.Text = ""
                            GroupConfig.Visible = False

                            ' The width covers the panel plus a 10-pixel margin, measured from the
                            ' form's left edge only when the tree is shown. Equal minimum and
                            ' maximum sizes fix the form size.
                            Dim nXMaxSize As Integer = PanelHW.Width + 10
                            If m_bDisplayHWTree Then
                                nXMaxSize = PanelHW.Left + PanelHW.Width + 10
                            End If
                            Me.MaximumSize = New System.Drawing.Size(nXMaxSize, GroupConfig.Location.Y + 60)
                            Me.MinimumSize = New System.Drawing.Size(nXMaxSize, GroupConfig.Location.Y + 60)
                            Me.Width = nXMaxSize
                            Me.Height = GroupConfig.Location.Y + 60
                            GroupPlacement.Enabled = True
                            TabConfigs.Enabled = True
                            BtnNewConf.Enabled = True
                            BtnRemoveConf.Enabled = True
                            ' The tab layout opens on the first configuration.
                            UpdateDialogByConfig(0)
                        End If
                    Else 'SINGLE CONFIGURATION
                        ' Setting the minimum and maximum to the same size fixes the form at a
                        ' width that includes the panel's left offset.
                        Dim xMax As Object = PanelHW.Left + PanelHW.Width + 10
                        GroupConfig.Visible = False
                        Me.MaximumSize = New System.Drawing.Size(xMax, GroupConfig.Location.Y + 60)
                        Me.MinimumSize = New System.Drawing.Size(xMax, GroupConfig.Location.Y + 60)
                        GroupPlacement.Enabled = True
                        TabConfigs.Enabled = True
                        BtnNewConf.Enabled = True
                        BtnRemoveConf.Enabled = True

                        Dim pHWConf As HWConfiguration
                        pHWConf = m_cHardware.Configurations.Item(0)

                        Dim strHWFolder As String = Utils.GetLibraryFolder()
                        If Not strHWFolder.EndsWith("\") Then strHWFolder = strHWFolder & "\"
                        Dim strHardwareModelPath As String = strHWFolder & "Hardware\Models\"
                        If Not My.Computer.FileSystem.FileExists(strHardwareModelPath & pHWConf.HWDir & "\" & pHWConf.HWFileName) Then
                            'TRY TO SAVE ON LIBRARY OF HW
                            m_cHardware.SaveHWElementInLibrary(pHWConf.HWDir, pHWConf.HWFileName)
                        Else 'Already present
                        End If
                        ' The single configuration's values are copied straight into the input
                        ' fields.
                        ComboMode.SelectedIndex = pHWConf.Mode
                        txtN.Text = pHWConf.Elements
                        txtD1.Text = pHWConf.EndDistance
                        txtHWName.Text = pHWConf.HWName
                        txtHWName.Tag = pHWConf.HWFileName
                        txtLibrary.Text = pHWConf.HWDir
                        txtLibrary.Tag = pHWConf.HWDir
                        txtD0.Text = pHWConf.StartDistance
                        ComboStep.Text = pHWConf.StepDist
                        m_bOnInit = True
                        'Fill placement params
                        ComboHWType.SelectedIndex = m_cHardware.TypeOfHardware
                        Dim strParamExpress As String = m_cHardware.GetParamExpression_X()
                        TxtParamX.Text = m_cHardware.ConvertExpressionToReadable(strParamExpress)
                        strParamExpress = m_cHardware.GetParamExpression_Y()
                        txtParamY.Text = m_cHardware.ConvertExpressionToReadable(strParamExpress)
                        txtX.Text = m_cHardware.PosX
                        txtY.Text = m_cHardware.PosY
                        txtZ.Text = m_cHardware.PosZ

                        m_bOnInit = False

                        ' Called directly because assigning an unchanged SelectedIndex raises no
                        ' SelectedIndexChanged event, yet the mode-dependent controls still need
                        ' refreshing.
                        ComboMode_SelectedIndexChanged(Nothing, Nothing)
                        'GROUP POSITIONING
                        ComboConfig.SelectedItem = My.Resources.SN_NOCONFIG
                    End If

                    ' PlacementOnEdge False selects the vertex-origin layout, and True selects the
                    ' edge-origin layout.
                    If m_cHardware.PlacementOnEdge = False Then
                        GroupSelectConfig.Enabled = True
                        GroupOriginEdge.Visible = False
                        GroupOriginVertex.Visible = True
                        '---------------------________________________------------------
                        m_bDontUpdateItems = False
                        m_bOnInit = True
                        'Fill placement params
                        Dim strParamExpress As String = m_cHardware.GetParamExpression_X()
                        TxtParamX.Text = m_cHardware.ConvertExpressionToReadable(strParamExpress)
                        strParamExpress = m_cHardware.GetParamExpression_Y()
                        txtParamY.Text = m_cHardware.ConvertExpressionToReadable(strParamExpress)
                        txtX.Text = m_cHardware.PosX
                        txtY.Text = m_cHardware.PosY
                        txtZ.Text = m_cHardware.PosZ

                        ' Lengths are rounded to 3 decimals, so 599.87654 shows as "Max X:
                        ' 599.877".
                        tsLblMaxX.Text = "Max X: " & Math.Round(m_cHardware.LenX, 3)
                        tsLblMaxY.Text = "Max Y: " & Math.Round(m_cHardware.LenY, 3)
                        ' AxDirection 1 selects the X axis and LenX as the panel length; any other
                        ' value selects Y and LenY.
                        If m_cHardware.AxDirection = 1 Then
                            OptDirectionX.Checked = True
                            m_dpanelLength = m_cHardware.LenX
                        Else
                            OptDirectionY.Checked = True
                            m_dpanelLength = m_cHardware.LenY
                        End If

                        LblStatus.Text = ""

                        ' Row highlighting applies only when several configurations exist.
                        If m_cHardware.Configurations.Count > 1 Then
                            HighlightActiveRow()
                        End If

                        m_bOnInit = False
                        m_bDontUpdateGrid = False
                    Else
                        ' In edge mode the face combo is limited to 0 and 1, shows the selected
                        ' face and is locked, and the panel length is always LenY.
                        GroupSelectConfig.Enabled = False
                        GroupOriginEdge.Visible = True
                        GroupOriginVertex.Visible = False
                        ToggleParams.Visible = False
                        ComboFace.Items.Clear()
                        ComboFace.Items.Add(0)
                        ComboFace.Items.Add(1)
                        ComboFace.Text = m_cHardware.SelectedEdgeFace
                        ComboFace.Enabled = False
                        ' The offset is rounded to the precision reported by m_cHardware.
                        txtOffset.Text = Math.Round(m_cHardware.BorderOffset, m_cHardware.ICPrecision)
                        m_dpanelLength = m_cHardware.LenY
                        tsLblMaxX.Text = ""
                        tsLblMaxY.Text = "Max Len: " & Math.Round(m_cHardware.LenY, 3)
                        m_bDontUpdateGrid = False
                        m_bDontUpdateItems = False
                    End If
                Else : setEnableStateOfDialogItems(False)
                End If
            Catch ex As Exception
                ' Any exception while loading leaves the dialog with its editing and commit
                ' controls disabled.
                setEnableStateOfDialogItems(False)
            End Try
        Else
            setEnableStateOfDialogItems(False)
        End If
        '------------------------------------------
    End Sub

#End Region

#Region "Configurations Handlers"
    ''' <summary>
    ''' Switches every editing and commit control together. It is called with False whenever no
    ''' hardware is loaded, which keeps Apply and OK unusable in that state.
    ''' </summary>
    Private Sub setEnableStateOfDialogItems(ByVal bValue As Boolean)
        ToggleParams.Enabled = bValue 'DISABLE triggering of displaying the Parametrical selection dialog
        GroupOriginVertex.Enabled = bValue
        GroupPlacement.Enabled = bValue
        TabConfigs.Enabled = bValue
        BtnNewConf.Enabled = bValue
        BtnRemoveConf.Enabled = bValue
        ComboConfig.Enabled = bValue
        btnAddNewConfig.Enabled = bValue
        GroupConfig.Enabled = bValue
        btnApply.Enabled = bValue
        btnOk.Enabled = bValue
        TogglePreview.Enabled = bValue
        ToggleDrill.Enabled = bValue
    End Sub

    ''' <summary>
    ''' Moves placement from an edge to a face: it shows the vertex-origin group, calls
    ''' SwitchToFace, then fills the vertex list and the axis data that the switch has just set.
    ''' </summary>
    Private Sub btnAttachToFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSwitchToFace.Click
        GroupOriginEdge.Visible = False
        GroupOriginVertex.Visible = True
        ToggleParams.Visible = True
        m_cHardware.SwitchToFace()

        Dim nLoop As Integer
        ' The loop bound is inclusive, so NumOfVertices of 4 adds the entries "0" to "4".
        For nLoop = 0 To m_cHardware.NumOfVertices
            ComboVertex.Items.Add(nLoop.ToString.Trim)
        Next

        ComboVertex.Text = m_cHardware.SelectedVertex

        If m_cHardware.AxDirection = 1 Then
            OptDirectionX.Checked = True
            m_dpanelLength = m_cHardware.LenX
        Else
            OptDirectionY.Checked = True
            m_dpanelLength = m_cHardware.LenY
        End If

        tsLblMaxX.Text = "Max X: " & Math.Round(m_cHardware.LenX, 3)
        tsLblMaxY.Text = "Max Y: " & Math.Round(m_cHardware.LenY, 3)
    End Sub
#End Region

#Region "Configurations Handlers"
    ''' <summary>
    ''' Copies the configuration at the selected tab through the HWConfiguration copy constructor
    ''' and appends it, so its index equals the new tab's index. The new tab, labelled with the new
    ''' count, is selected.
    ''' </summary>
    Private Sub BtnNewIConf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNewConf.Click
        Dim nIdxConfig As Integer = TabConfigs.SelectedIndex
        Dim cHWConfig As HWConfiguration = m_cHardware.Item(nIdxConfig)
        Dim cHWConfig2 As HWConfiguration = New HWConfiguration(cHWConfig)
        m_cHardware.Configurations.Add(cHWConfig2)
        TabConfigs.TabPages.Add("Conf:" & TabConfigs.TabPages.Count + 1)
        TabConfigs.SelectedIndex = TabConfigs.TabPages.Count - 1
        ' Removing becomes possible once at least two configurations exist.
        If TabConfigs.TabPages.Count > 1 Then BtnRemoveConf.Enabled = True
    End Sub

    ''' <summary>
    ''' Removes the same index from the configuration list and the tabs so that tab i keeps matching
    ''' Configurations(i). It then relabels the tabs, so removing Conf:2 of three turns Conf:3 into
    ''' Conf:2.
    ''' </summary>
    Private Sub BtnRemoveConf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemoveConf.Click
        Dim iSelected As Integer = TabConfigs.SelectedIndex
        m_cHardware.Configurations.RemoveAt(iSelected)
        TabConfigs.TabPages.RemoveAt(iSelected)
        For iLoop = 0 To TabConfigs.TabPages.Count - 1
            TabConfigs.TabPages(iLoop).Text = "Conf:" & iLoop + 1
        Next
        ' With one configuration left, removing is disabled so the list never becomes empty.
        If TabConfigs.TabPages.Count = 1 Then BtnRemoveConf.Enabled = False
    End Sub

    ''' <summary>
    ''' Selecting fires before the tab changes, and e.TabPageIndex is the index of the target tab.
    ''' </summary>
    Private Sub TabConfigs_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabConfigs.Selecting
        Dim iIdxConfig As Integer = e.TabPageIndex
        UpdateDialogByConfig(iIdxConfig)
    End Sub

    ''' <summary>
    ''' Copies one configuration into the controls while m_bDontUpdateItems is set. The mode decides
    ''' where distances go: mode 0 puts the end distance in the computed box, mode 1 puts both start
    ''' and end there, mode 2 shows the step as "Auto", and modes 3 and 4 fill step, start and end
    ''' directly. Every distance is rounded to the precision reported by m_cHardware.
    ''' </summary>
    Private Sub UpdateDialogByConfig(ByVal iIdxConfig As Integer)
        Dim pHWConfig As HWConfiguration = m_cHardware.Item(iIdxConfig)
        m_bDontUpdateItems = True
        ComboHWType.SelectedIndex = m_cHardware.TypeOfHardware

        Select Case pHWConfig.Mode
            Case 0 : txtCalcD1.Text = Math.Round(pHWConfig.EndDistance, m_cHardware.ICPrecision)
                txtD0.Text = Math.Round(pHWConfig.StartDistance, m_cHardware.ICPrecision)
                ComboStep.Text = Math.Round(pHWConfig.StepDist, m_cHardware.ICPrecision)
            Case 1 : txtCalcD0.Text = Math.Round(pHWConfig.StartDistance, m_cHardware.ICPrecision)
                txtCalcD1.Text = Math.Round(pHWConfig.EndDistance, m_cHardware.ICPrecision)
                ComboStep.Text = Math.Round(pHWConfig.StepDist, m_cHardware.ICPrecision)
            Case 2 : txtStep.Text = "Auto"
                txtD0.Text = Math.Round(pHWConfig.StartDistance, m_cHardware.ICPrecision)
                txtD1.Text = Math.Round(pHWConfig.EndDistance, m_cHardware.ICPrecision)
            Case 3 : ComboStep.Text = Math.Round(pHWConfig.StepDist, m_cHardware.ICPrecision)
                txtD0.Text = Math.Round(pHWConfig.StartDistance, m_cHardware.ICPrecision)
                txtD1.Text = Math.Round(pHWConfig.EndDistance, m_cHardware.ICPrecision)
            Case 4 : ComboStep.Text = Math.Round(pHWConfig.StepDist, m_cHardware.ICPrecision)
                txtD0.Text = Math.Round(pHWConfig.StartDistance, m_cHardware.ICPrecision)
                txtD1.Text = Math.Round(pHWConfig.EndDistance, m_cHardware.ICPrecision)
        End Select

        ' An optimized configuration shows its element count in the computed box; otherwise the
        ' count goes into the editable box.
        If pHWConfig.Optimized Then
            txtCalcN.Text = pHWConfig.Elements
        Else
            txtN.Text = pHWConfig.Elements
        End If

        txtConfZ.Text = pHWConfig.ZPosition
        txtHWName.Text = pHWConfig.HWName
        txtHWName.Tag = pHWConfig.HWFileName
        txtLibrary.Text = pHWConfig.HWDir
        txtLibrary.Tag = pHWConfig.HWDir
        ToggleOptimize.Checked = pHWConfig.Optimized
        txtOffsetCnt.Text = Math.Round(pHWConfig.OffsetFromCenter, m_cHardware.ICPrecision)
        ' A non-empty PositionalParam is passed to SetParametricalPosition, and the resulting X
        ' and Y expressions and positions are read back for display.
        If pHWConfig.PositionalParam = "" Then
            'EMPTY POSITION_PARAM WE USE AS BEFORE THE PosX, PosY for HW ELEMENT CORD AND DO NOTHING
            m_cHardware.SetParamExpression_X("")
            m_cHardware.SetParamExpression_Y("")
            m_cHardware.SetParamExpression_Z("")
            txtX.Text = ""
            txtY.Text = ""
            txtZ.Text = ""
            m_cHardware.PosX = 0
            m_cHardware.PosY = 0
            m_cHardware.PosZ = 0
        Else
            m_cHardware.SetParametricalPosition(pHWConfig.PositionalParam)
            Dim strParamExpress As String = m_cHardware.GetParamExpression_X()
            TxtParamX.Text = m_cHardware.ConvertExpressionToReadable(strParamExpress)
            strParamExpress = m_cHardware.GetParamExpression_Y()
            txtParamY.Text = m_cHardware.ConvertExpressionToReadable(strParamExpress)
            txtX.Text = m_cHardware.PosX
            txtY.Text = m_cHardware.PosY
            txtZ.Text = m_cHardware.PosZ

        End If

        ' As above, the handler is called directly when the mode index is already current, because
        ' assigning it again raises no event.
        If ComboMode.SelectedIndex = pHWConfig.Mode Then
            ComboMode_SelectedIndexChanged(Nothing, Nothing)
        Else : ComboMode.SelectedIndex = pHWConfig.Mode
        End If

        ' The configuration is pushed through UpdateItemValues unless editing is in progress with
        ' preview on.
        If m_bOnEdit And TogglePreview.Checked Then
        Else : UpdateItemValues(pHWConfig)
        End If
        m_bDontUpdateItems = False
    End Sub
#End Region


End Class
