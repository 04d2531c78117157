' Assigns identifiers to the parts and cabinets of a tree of shapes and stores them as GARDENIA_*
' custom properties, optionally also as element names, BOM part numbers and BOM descriptions.
' StartMarkElements copies the dialog settings into fields and counts the work with CountElms. It
' then runs two recursive walks: CountMainElms numbers cabinets and parts, and CountElmsToCodify
' followed by CodifyEqualElements gives parts that ElementDefinition judges equal one shared code.
' The counters, option flags, progress bar and definition list are fields shared by these walks,
' so StartMarkElements has to set them before any walk runs. EvaluateStrings expands tokens in
' every prefix and suffix.
Imports JalsarioMain
Imports interop

Public Class MarkElements
    ''' <summary>
    ''' Prefix and suffix for the per-part GARDENIA_ID, read from the dialog in StartMarkElements.
    ''' </summary>
    Private m_strPrefix As String
    Private m_strSuffix As String
    ''' <summary>
    ''' Running count of parts numbered in pass one. The next part gets m_iCounter + 1, and it is
    ''' reset to 0 for each counted cabinet when m_bOKEIDByCabinet is set.
    ''' </summary>
    Private m_iCounter As Integer

    Private m_strCabPrefix As String
    Private m_strCabSuffix As String
    ''' <summary>
    ''' Counts cabinets in pass one. It is reset to 0 before pass two, where it counts visited
    ''' cabinet and assembly nodes instead. EvaluateStrings substitutes its current value for
    ''' &lt;I&gt;.
    ''' </summary>
    Private m_iCabinetCounter As Integer

    ''' <summary>
    ''' Padding character for numeric codes. StartMarkElements always sets it to "0".
    ''' </summary>
    Private m_strFillChar As String

    Private m_strCodePrefix As String
    Private m_strCodeSuffix As String
    ''' <summary>
    ''' Last shared code number handed out in pass two. A new code takes m_iCodeCounter + 1.
    ''' </summary>
    Private m_iCodeCounter As Integer
    ''' <summary>
    ''' Start value typed in the dialog. It is kept so that CodifyEqualElements can restore
    ''' m_iCodeCounter when a cabinet restarts numbering.
    ''' </summary>
    Private m_iStartCodeCounter As Integer

    Private m_bSetCabinetName As Boolean
    Private m_bSetPanelPN As Boolean
    Private m_bLockPN As Boolean
    Private m_bSetPanelDescrByName As Boolean
    Private m_bOKEIDByCabinet As Boolean
    Private m_bOKEIDSetDescription As Boolean
    Private m_bOKEIDSetCabinetPartNumberByName As Boolean
    Private m_bOKEIDSetCabinetPartNumber As Boolean
    ''' <summary>
    ''' When set, pass two skips the equality search, so every part gets a fresh code.
    ''' </summary>
    Private m_bGARDENIAContinueNumbering As Boolean

    ''' <summary>
    ''' Work counter reused by both passes. It holds the node total for pass one and is then
    ''' recounted for pass two. It sizes the progress bar.
    ''' </summary>
    Private m_NodeToElaborate As Integer
    Private m_iHwndParent As Integer

    ''' <summary>
    ''' Progress bar of the progress window, stored so that the recursive walks can advance it. It
    ''' stays Nothing until StartMarkElements shows the window.
    ''' </summary>
    Private m_cProgressBas As Infragistics.Win.UltraWinProgressBar.UltraProgressBar

    ''' <summary>
    ''' ElementDefinition entries created in pass two. Each entry holds a code and a quantity that
    ''' later equal parts reuse.
    ''' </summary>
    Private m_cElemDefinitions As ArrayList
    Private m_cNumberedParents As ArrayList

    Private m_cIZBaseApp As ValvaVik.IZBaseApp

    ''' <summary>
    ''' Application object handed on to the progress window in StartMarkElements.
    ''' </summary>
    Public WriteOnly Property ICBaseApp As ValvaVik.IZBaseApp
        Set(ByVal value As ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>
    ''' Window handle that StartMarkElements wraps as the owner of the progress window.
    ''' </summary>
    Public WriteOnly Property ParentHwnd As Integer
        Set(ByVal value As Integer)
            m_iHwndParent = value
        End Set
    End Property

    ''' <summary>
    ''' Walks a shape and sets the locked part-number state with SetPartNumberLocked. A compound
    ''' shape is handled directly. For a group shape, each child group is set and then walked
    ''' recursively, and each child compound is set. Other shape types are left alone.
    ''' </summary>
    Public Sub SetLockedPNStatus(ByVal objTShape As Object, ByVal bState As Boolean)
        If objTShape Is Nothing Then Exit Sub

        If objTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then

            Dim objChildShapes As Object
            Dim i As Integer
            Dim iCount As Integer

            objChildShapes = objTShape.childshapes

            iCount = objChildShapes.Count
            ' ChildShapes is indexed from 1, so the loop runs 1 to Count. An empty group does
            ' nothing.
            For i = 1 To iCount
                If objChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    SetPartNumberLocked(objChildShapes.Item(i).InstanceShape, bState)
                    'Gestione Ricorsione. Richiamiamo la stessa funzione per gestire le ramificazioni piu profonde.
                    SetLockedPNStatus(objChildShapes.Item(i), bState)
                Else
                    If objChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        SetPartNumberLocked(objChildShapes.Item(i).InstanceShape, bState)
                    End If
                End If
            Next

        ElseIf objTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
            SetPartNumberLocked(objTShape.InstanceShape, bState)
        End If
    End Sub

    ''' <summary>
    ''' Pass one writes cabinet IDs and part IDs; pass two writes the shared codes for equal parts.
    ''' Returns False when the node is Nothing, the dialog is cancelled or a pass fails; True otherwise.
    ''' </summary>
    Public Function StartMarkElements(ByVal cNodeMain As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal bMarkAllElements As Boolean) As Boolean
        ' Nothing is marked for a missing node, and no dialog is shown.
        If cNodeMain Is Nothing Then Return False

        Dim strFileReport As String
        Dim frmDlgCounter As dlgCount


        ' The node Tag is expected to be a file path. The report name is made by swapping ".ics"
        ' for ".rpt".
        strFileReport = cNodeMain.Tag
        strFileReport = strFileReport.Replace(".ics", ".rpt")

        frmDlgCounter = New dlgCount
        ' The modal dialog must be closed before its fields are read. If it was not accepted, the
        ' dialog is disposed and the method stops before any field changes.
        frmDlgCounter.ShowDialog()

        If frmDlgCounter.Accepted = False Then
            frmDlgCounter.Dispose()
            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        m_iCounter = 0
        ' Val reads the leading number of the text: "12abc" gives 12, and empty text gives 0. With
        ' a start of 100, the first new code in pass two is number 101.
        m_iCodeCounter = Val(frmDlgCounter.txtCodeStartCnt.Text)
        m_iStartCodeCounter = m_iCodeCounter

        m_iCabinetCounter = 0


        m_strPrefix = frmDlgCounter.txtPrefix.Text
        m_strSuffix = frmDlgCounter.txtSuffix.Text
        m_strFillChar = "0"

        m_strCodePrefix = frmDlgCounter.txtCodePrefix.Text
        m_strCodeSuffix = frmDlgCounter.txtCodeSuffix.Text

        m_strCabPrefix = frmDlgCounter.txtCabPrefix.Text
        m_strCabSuffix = frmDlgCounter.txtCabSuffix.Text

        m_bSetCabinetName = frmDlgCounter.ToggleSetCabinetName.Checked
        m_bSetPanelPN = frmDlgCounter.ToggleSetPanelPN.Checked
        m_bLockPN = frmDlgCounter.ToggleLockPN.Checked
        m_bSetPanelDescrByName = frmDlgCounter.ToggleDescrByName.Checked

        m_bOKEIDByCabinet = frmDlgCounter.ToggleOKEIDByCabinet.Checked
        m_bOKEIDSetDescription = frmDlgCounter.ToggleSetCabDescription.Checked
        m_bOKEIDSetCabinetPartNumberByName = frmDlgCounter.ToggleSetCabPNByName.Checked
        m_bOKEIDSetCabinetPartNumber = frmDlgCounter.ToggleSetCabPN.Checked

        m_bGARDENIAContinueNumbering = frmDlgCounter.ToggleAlwaysCount.Checked
        frmDlgCounter.Dispose()
        ' A fresh list per run, so parents numbered in an earlier run are numbered again.
        m_cNumberedParents = New ArrayList

        m_NodeToElaborate = 0
        Dim bStopUpdate As Boolean = False
        Dim bSucceeded As Boolean = True

        Cursor.Current = Cursors.WaitCursor

        ' Counts the work before the progress window exists. If nothing qualifies, neither pass
        ' runs, and the method still returns True.
        CountElms(cNodeMain)

        If 0 < m_NodeToElaborate Then

            Dim cWin32HWNDParent As Win32HWNDWrapper
            Dim frmProgress As dlgProgressMark


            ' The progress window is modeless and owned by the host window, so the code keeps
            ' running while the window shows progress.
            cWin32HWNDParent = New Win32HWNDWrapper(m_iHwndParent)
            frmProgress = New dlgProgressMark
            frmProgress.ICBaseApp = Me.m_cIZBaseApp
            frmProgress.Show(cWin32HWNDParent)
            frmProgress.lblCount.Text = m_NodeToElaborate
            ' The maximum is one above the count. The walks also raise it by 2 whenever a step
            ' would pass it, so a low count does not stop progress.
            frmProgress.ProgressBar.Maximum = m_NodeToElaborate + 1
            frmProgress.Refresh()

            m_cProgressBas = frmProgress.ProgressBar

            Try
                ' Pass one visits only the checked or indeterminate top-level children. Deeper
                ' nodes are not filtered by check state inside CountMainElms.
                For i = 0 To cNodeMain.Nodes.Count - 1
                    Cursor.Current = Cursors.WaitCursor
                    If cNodeMain.Nodes(i).CheckedState <> Windows.Forms.CheckState.Unchecked Then
                        CountMainElms(cNodeMain.Nodes(i))
                    End If
                Next
                Cursor.Current = Cursors.WaitCursor

                'Fase 2 Coodifica Elementi Uguali
                m_NodeToElaborate = 0

                ' Recounts only the unsuppressed compound parts that pass two will codify, so the
                ' bar is rescaled for that pass.
                CountElmsToCodify(cNodeMain)

                frmProgress.lblCount.Text = m_NodeToElaborate
                frmProgress.lblDescr.Text = "Codification of Equal Elements :"
                frmProgress.ProgressBar.Value = 0
                frmProgress.ProgressBar.Maximum = m_NodeToElaborate + 1
                frmProgress.Refresh()

                ' Each run starts with an empty definition list, so equality is judged only among
                ' parts of this run.
                m_cElemDefinitions = New ArrayList
                ' Resetting here makes <I> in code prefixes and suffixes count the assemblies
                ' visited in pass two, starting from 1.
                m_iCabinetCounter = 0

                'La funzione seguente effettua la cifraura degli elementi uguali.
                CodifyEqualElements(cNodeMain, bMarkAllElements)
                ' The definitions are cleared once the codes have been written to the elements.
                m_cElemDefinitions.Clear()
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                bSucceeded = False
                MessageBox.Show(ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Any exception in either pass ends the remaining work and is shown in a message, and
            ' the progress window is still closed.
            frmProgress.Close()
            frmProgress.Dispose()
        End If

        Cursor.Current = Cursors.Default

        Return bSucceeded
    End Function
    ''' <summary>
    ''' Recursively counts what pass one will advance the progress bar for. It counts cabinets that
    ''' are numbered on their own and compound parts outside cabinet or assembly nodes. It skips
    ''' unchecked nodes and shapes whose names start with "-", and it adds the total to
    ''' m_NodeToElaborate.
    ''' </summary>
    Private Sub CountElms(ByVal cMainNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        If cMainNode Is Nothing Then Exit Sub

        For i = 0 To cMainNode.Nodes.Count - 1

            Dim cNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cMainNode.Nodes(i)
            If cNode.CheckedState = Windows.Forms.CheckState.Unchecked Then
                Continue For
            End If

            Dim cTShape As Object
            Dim cIZBimElement As ValvaVik.IZElement

            cTShape = cNode.DataKey




            cIZBimElement = XFormTShapeToIZElement(cTShape)
            ' A name that starts with "-" excludes the shape and its whole branch.
            If cTShape.instanceshape.Name.StartsWith("-") = False Then
                'Controlliamo se lo shape è sospresso, nel caso gli elementi soppressi non devono essere nemmeno elaborati
                Debug.Print(cNode.Text)
                ' The node Key prefix tells the node's role. CABINET and ASSEMBLY nodes are
                ' containers that are walked into. Any other node counts only if its shape is a
                ' compound.
                If cNode.Key.StartsWith("CABINET") Or cNode.Key.StartsWith("ASSEMBLY") Then
                    If cNode.Key.StartsWith("CABINET") Then
                        Dim bCountEach As Boolean = True
                        Dim cTShapeSubCab As Object = cTShape.parent
                        ' A cabinet whose parent shape has an empty name counts as a cabinet of
                        ' its own.
                        If cTShapeSubCab.name = "" Then
                            bCountEach = True
                        Else
                            ' stiamo analizzando un Subcabinet
                            Try
                                ' A parent with no parent of its own also counts the cabinet.
                                ' Otherwise the cabinet is not counted when its parent is a
                                ' drawers, doors or frame assembly, or when the shape is a
                                ' subcabinet.
                                If cTShapeSubCab.parent Is Nothing Then
                                    bCountEach = True
                                Else
                                    If IsDrawersAssembly(cTShapeSubCab.instanceshape) Then

                                        bCountEach = False

                                    End If

                                    If IsDoorsAssembly(cTShapeSubCab.instanceshape) Then

                                        bCountEach = False

                                    End If

                                    If IsFrameAssembly(cTShapeSubCab.instanceshape) Then

                                        bCountEach = False

                                    End If

                                    If IsSubCabinet(cTShape) Then

                                        bCountEach = False

                                    End If
                                End If
                            Catch ex As Exception
                                ' If reading the parent chain throws, the cabinet is counted.
                                bCountEach = True
                            End Try
                        End If

                        If bCountEach = True Then
                            m_NodeToElaborate += 1
                        End If
                    End If
                    'Ricorsione sulla funzione per scendere nei livelli piu profondi dello shape
                    CountElms(cNode)
                Else
                    'Se il nodo contiene un compound (non cabinet ma solo figlio)
                    If cTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        m_NodeToElaborate += 1
                    End If
                End If
            End If
        Next
        ' Keeps the same counting rule as CountMainElms, so that the progress total matches the
        ' steps pass one takes.
        Return
    End Sub

    'Conta elementi cabinet panel primario - ricorsivo per assembly


    Private Sub CountMainElms(ByVal cMainNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        ' Walks cabinets and assemblies depth first. A cabinet's GARDENIA_CAB_ID is written before
        ' its children are visited, because the parts below read it back from the cabinet.
        If cMainNode Is Nothing Then Exit Sub

        ' Numbers one tree node in pass one and then recurses into it. The shape is taken from the
        ' node's DataKey and converted to an element up front, because every branch below writes
        ' properties through that element.
        Dim cTShape As Object
        Dim cIZBimElement As ValvaVik.IZElement

        cTShape = cMainNode.DataKey
        cIZBimElement = XFormTShapeToIZElement(cTShape)

        Dim strPrefix As String
        Dim strSuffix As String
        Dim strCodeXCabinet As String
        Dim bCountEach As Boolean
        Dim cTShapeSubCab As Object
        Dim cCustomPropMgr As ValvaVik.IZCustomPropMgr

        If cMainNode.Key.StartsWith("CABINET") Or cMainNode.Key.StartsWith("ASSEMBLY") Then

            If cMainNode.Key.StartsWith("CABINET") Then
                bCountEach = True

                cTShapeSubCab = cTShape.parent
                ' Uses the same stand-alone cabinet test as CountElms. Only cabinets that pass it
                ' get a cabinet number.
                If cTShapeSubCab.name = "" Then
                    bCountEach = True
                Else
                    ' stiamo analizzando un Subcabinet
                    Try
                        If cTShapeSubCab.parent Is Nothing Then
                            bCountEach = True
                        Else
                            If IsDrawersAssembly(cTShapeSubCab.instanceshape) Then
                                bCountEach = False
                            End If

                            If IsDoorsAssembly(cTShapeSubCab.instanceshape) Then
                                bCountEach = False
                            End If

                            If IsFrameAssembly(cTShapeSubCab.instanceshape) Then
                                bCountEach = False
                            End If

                            If IsSubCabinet(cTShape) Then
                                bCountEach = False
                            End If
                        End If
                    Catch ex As Exception
                        bCountEach = True
                    End Try
                End If

                If bCountEach = True Then
                    If m_bOKEIDByCabinet = True Then
                        m_iCounter = 0
                    End If
                    ' The counter is raised before use, so the first cabinet gets number 1.
                    m_iCabinetCounter += 1

                    strPrefix = m_strCabPrefix
                    strSuffix = m_strCabSuffix
                    EvaluateStrings(cTShape.instanceshape, cIZBimElement, strPrefix, strSuffix)
                    ' Pads to at least three digits and never truncates. For example, a counter of
                    ' 7 with prefix "CAB" and an empty suffix gives "CAB007", while 1234 stays
                    ' "1234".
                    strCodeXCabinet = m_iCabinetCounter.ToString.PadLeft(3, m_strFillChar)
                    strCodeXCabinet = strPrefix & strCodeXCabinet & strSuffix

                    'Cabinet ID
                    cCustomPropMgr = cIZBimElement.CustomProps(True)
                    If Not cCustomPropMgr Is Nothing Then
                        cCustomPropMgr.AddCustomProp("GARDENIA_CAB_ID", strCodeXCabinet, True)
                    End If


                    ' The new name goes to both the model element and the tree node text, so the
                    ' tree stays in step with the model.
                    If m_bSetCabinetName Then
                        cIZBimElement.Name = strCodeXCabinet
                        cMainNode.Text = strCodeXCabinet
                    End If

                    If m_bOKEIDSetDescription Then
                        Dim cAssembly As ValvaVik.IZAssembly
                        cAssembly = cIZBimElement
                        cAssembly.BOMDescription = cIZBimElement.Name
                    End If
                    If m_bOKEIDSetCabinetPartNumberByName = True Then
                        Dim cAssembly As ValvaVik.IZAssembly
                        cAssembly = cIZBimElement
                        cAssembly.BOMPartNumber = cIZBimElement.Name
                    End If

                    If m_bOKEIDSetCabinetPartNumber = True Then
                        Dim cAssembly As ValvaVik.IZAssembly
                        cAssembly = cIZBimElement
                        cAssembly.BOMPartNumber = strCodeXCabinet
                    End If


                    ' The bar advances once per numbered cabinet. The maximum grows by 2 whenever
                    ' the next step would pass it.
                    If Not m_cProgressBas Is Nothing Then
                        If m_cProgressBas.Value + 1 > m_cProgressBas.Maximum Then
                            m_cProgressBas.Maximum = m_cProgressBas.Maximum + 2
                        End If
                        m_cProgressBas.Value = m_cProgressBas.Value + 1
                        m_cProgressBas.Refresh()
                    End If
                End If
            End If

            'Ricorsione sulla funzione per scendere nei livelli piu profonti dello shape
            For i = 0 To cMainNode.Nodes.Count - 1
                Dim cNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cMainNode.Nodes(i)
                CountMainElms(cNode)
            Next
        Else ' Fine counter elementi Cabinet
            ' HARDWARE & HINGES SYSTEMS DATA
            '
            ' Ricerca dell'assembly che lo contine, e della sua classification
            '
            If cMainNode.Key.StartsWith("HARDWARE") Then
                ' For a hardware node, each direct child gets the opening system and the name of
                ' its main cabinet assembly. The hardware nodes take no part numbers.
                Dim strCabinetSystem As String
                Dim strCodeXText As String
                Dim cObject As Object
                Dim objCabinetAssembly As Object

                Dim cCustomPropMgrCab As ValvaVik.IZCustomPropMgr
                Dim objCustomPropCab As Object
                Dim cIZBimElementCab As ValvaVik.IZElement

                strCabinetSystem = ""
                strCodeXText = " "

                ' The cabinet is searched from the hardware node's own shape, not from each child
                ' shape.
                objCabinetAssembly = GetMainCabinetAssembly(cTShape)

                If Not (objCabinetAssembly) Is Nothing Then
                    Try
                        Debug.Print("CabinetAssembly = " & objCabinetAssembly.instanceshape.name)
                        Debug.Print("Part= " & cTShape.instanceshape.name)

                        cIZBimElementCab = XFormTShapeToIZElement(objCabinetAssembly)

                        cCustomPropMgrCab = cIZBimElementCab.CustomProps(True)
                        ' Any failure while reading the cabinet's system leaves strCabinetSystem
                        ' empty.
                        objCustomPropCab = cCustomPropMgrCab.GetValueByName("GARDENIA_CABSYSTEM")
                        strCabinetSystem = objCustomPropCab.ToString

                    Catch ex As Exception
                    End Try
                End If

                ' "_" is written when the cabinet has no system or it could not be read, so
                ' GARDENIA_CAB_S is never empty.
                If strCabinetSystem = "" Then strCabinetSystem = "_"
                Dim i As Integer
                For i = 0 To cMainNode.Nodes.Count - 1
                    Dim cNodeItem As Infragistics.Win.UltraWinTree.UltraTreeNode = cMainNode.Nodes(i)
                    cObject = cNodeItem.DataKey
                    Dim cIZelem As ValvaVik.IZElement = XFormTShapeToIZElement(cObject)
                    cCustomPropMgr = cIZelem.CustomProps(True)
                    If Not cCustomPropMgr Is Nothing Then
                        ' Writes the system, or "_", to every child, even when no cabinet was
                        ' found.
                        cCustomPropMgr.AddCustomProp("GARDENIA_CAB_S", strCabinetSystem, True)
                    End If
                    ' GARDENIA_CAB_C is written only when a cabinet was found, and then holds the
                    ' cabinet shape's name.
                    If Not objCabinetAssembly Is Nothing Then
                        cCustomPropMgr.AddCustomProp("GARDENIA_CAB_C", objCabinetAssembly.instanceshape.name, True)
                    End If
                Next
            ElseIf cTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                If cTShape.instanceshape.Name.StartsWith("-") = False Then
                    If cTShape.instanceshape.suppressed = False Then
                        Dim strCodeX As String = CStr(m_iCounter + 1)
                        Dim strCabSystem As String
                        Dim strCabID As String
                        Dim objCabAssembly As Object

                        If m_strFillChar <> "" Then
                            ' Pads with the fill character up to three characters. Length 1 loops
                            ' twice, so "5" becomes "005". Length 2 loops once, so "12" becomes
                            ' "012". Length 3 or more does not loop.
                            For j As Integer = strCodeX.Length To 2
                                strCodeX = m_strFillChar & strCodeX
                            Next
                        End If

                        strPrefix = m_strPrefix
                        strSuffix = m_strSuffix
                        EvaluateStrings(cTShape.instanceshape, cIZBimElement, strPrefix, strSuffix)
                        strCodeX = strPrefix & strCodeX & strSuffix

                        strCabSystem = ""
                        ' The default cabinet ID is a single space. It remains the value whenever
                        ' no cabinet is found or its ID cannot be read.
                        strCabID = " "

                        objCabAssembly = GetMainCabinetAssembly(cTShape)

                        ' The cabinet's GARDENIA_CAB_ID was written earlier in this pass, when the
                        ' walk passed the cabinet node. A failed read keeps the defaults.
                        If Not objCabAssembly Is Nothing Then
                            Debug.Print("CabinetAssembly = " & objCabAssembly.instanceshape.name)
                            Debug.Print("Part= " & cTShape.instanceshape.name)
                            Try
                                Dim cIZCab As ValvaVik.IZElement = XFormTShapeToIZElement(objCabAssembly)
                                Dim cPropMgrCab As ValvaVik.IZCustomPropMgr = cIZCab.CustomProps(True)
                                strCabID = cPropMgrCab.GetValueByName("GARDENIA_CAB_ID")
                                Dim objCabSystem As Object = cPropMgrCab.GetValueByName("GARDENIA_CABSYSTEM")
                                strCabSystem = objCabSystem.ToString
                            Catch ex As Exception
                            End Try
                        Else
                            ' Without a cabinet assembly, the part's direct parent stands in for
                            ' the cabinet. Its tsid decides whether it has been handled already; a
                            ' missing tsid stays 0 and skips this step.
                            Dim cTShapeParent As Object = cTShape.parent
                            Dim iTsid As Integer = 0
                            Try
                                iTsid = cTShapeParent.tsid
                            Catch ex As Exception
                            End Try

                            If iTsid > 0 AndAlso Not m_cNumberedParents.Contains(iTsid) Then
                                m_cNumberedParents.Add(iTsid)
                                Dim cIZParent As ValvaVik.IZElement

                                If m_bSetCabinetName Then
                                    m_iCabinetCounter += 1
                                    cTShapeParent.instanceshape.Name = m_strCabPrefix & m_iCabinetCounter & m_strCabSuffix
                                End If

                                cIZParent = XFormTShapeToIZElement(cTShapeParent)

                                If m_bOKEIDSetDescription Then
                                    Dim cAssembly As ValvaVik.IZAssembly
                                    cAssembly = cIZParent
                                    cAssembly.BOMDescription = cIZParent.Name
                                End If
                                If m_bOKEIDSetCabinetPartNumberByName Then
                                    Dim cAssembly As ValvaVik.IZAssembly
                                    cAssembly = cIZParent
                                    cAssembly.BOMPartNumber = cIZParent.Name
                                End If
                                If m_bOKEIDSetCabinetPartNumber Then
                                    Dim cAssembly As ValvaVik.IZAssembly
                                    cAssembly = cIZParent
                                    cAssembly.BOMPartNumber = m_strCabPrefix & m_iCabinetCounter & m_strCabSuffix
                                End If
                            End If
                        End If

                        ' Joins the cabinet ID and the part code with a dot, for example "CAB007"
                        ' and "P012" give "CAB007.P012". Without a cabinet the result starts with
                        ' the single-space default.
                        If m_bOKEIDByCabinet Then strCodeX = strCabID & "." & strCodeX

                        cCustomPropMgr = cIZBimElement.CustomProps(True)
                        If Not cCustomPropMgr Is Nothing Then
                            cCustomPropMgr.AddCustomProp("GARDENIA_ID", strCodeX, True)
                            cCustomPropMgr.AddCustomProp("GARDENIA_CAB_ID", strCabID, True)
                            ' GARDENIA_CAB_N holds the part's own element name.
                            cCustomPropMgr.AddCustomProp("GARDENIA_CAB_N", cIZBimElement.Name, True)
                            If Not objCabAssembly Is Nothing Then
                                cCustomPropMgr.AddCustomProp("GARDENIA_CAB_C", objCabAssembly.instanceshape.name, True)
                            End If
                            ' The system is written only when a cabinet system was read, unlike
                            ' the hardware branch, which writes "_" in that case.
                            If strCabSystem <> "" Then
                                cCustomPropMgr.AddCustomProp("GARDENIA_CAB_S", strCabSystem, True)
                            End If
                            ' A part whose property manager is Nothing gets no ID and does not use
                            ' up a number.
                            m_iCounter += 1
                        End If
                    End If
                End If

                ' The bar advances for every compound node reached here, including the skipped "-"
                ' and suppressed ones, to match CountElms, which counts such nodes too.
                If Not m_cProgressBas Is Nothing Then
                    If m_cProgressBas.Value + 1 > m_cProgressBas.Maximum Then
                        m_cProgressBas.Maximum = m_cProgressBas.Maximum + 2
                    End If
                    m_cProgressBas.Value = m_cProgressBas.Value + 1
                    m_cProgressBas.Refresh()
                End If
            End If

        End If 'If cMainNode.Key.StartsWith("CABINET") Or cMainNode.Key.StartsWith("ASSEMBLY") Then
    End Sub
    ''' <summary>
    ''' Controlla il numero di elementi che verranno analizzati per la codifica e li conta, 
    ''' aggiornando la variabile Me.m_NodeToElaborate 
    ''' </summary>
    ''' <param name="cMainNode">Nodo principale dell'albero dal quale partire per effettuare il conteggio</param>
    ''' <remarks></remarks>
    Private Sub CountElmsToCodify(ByVal cMainNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        ' A compound counts only if neither its own shape nor its tree parent's shape is named
        ' with "-" or suppressed, and its shape parent is not suppressed. Branches under a skipped
        ' container are not walked.
        If cMainNode Is Nothing Then Exit Sub


        For i = 0 To cMainNode.Nodes.Count - 1
            Dim cNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cMainNode.Nodes(i)
            Dim cTShape As Object = cNode.DataKey
            Dim cBimelement As ValvaVik.IZElement = XFormTShapeToIZElement(cTShape)

            If (cTShape.instanceshape.Name.StartsWith("-") = False) And (cTShape.instanceshape.suppressed = False) Then

                Debug.Print(cNode.Text)

                If cNode.Key.StartsWith("CABINET") Or cNode.Key.StartsWith("ASSEMBLY") Then
                    'Ricorsione sulla funzione per scendere nei livelli piu profonti dello shape
                    CountElmsToCodify(cNode)
                Else
                    If cTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        'Se lo shape è contenuto in una subassembly che è sospresso allora anch'esso deve essere considerato supresso
                        Dim bParentModelSuppressed As Boolean = False
                        Try
                            ' If the parent cannot be read, the part is treated as not suppressed.
                            bParentModelSuppressed = cTShape.parent.InstanceShape.suppressed
                        Catch ex As Exception
                        End Try

                        If cTShape.InstanceShape.suppressed = False And bParentModelSuppressed = False Then
                            m_NodeToElaborate += 1
                        End If
                    End If
                End If
            End If '(cTShape.instanceshape.Name.StartsWith("-") = False) And (cTShape.instanceshape.suppressed = False)
        Next
    End Sub

    ''' <summary>
    ''' Assegna codici in base a regola.
    ''' </summary>
    ''' <param name="cMainNode">Nodo principale dell'albero dal quale partire per effettuare la codifica</param>
    ''' <param name="bAllElement">Specificare TRUE se si vuole proseguire al di là del nodo cabinet, False se si vuole codificare lo shape corrente fintanto che non termina il ramo</param>
    ''' <remarks></remarks>
    Private Sub CodifyEqualElements(ByVal cMainNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal bAllElement As Boolean)
        ' Pass two. For each part that is not excluded, it looks for an equal part among the
        ' definitions already made. An equal part reuses that part's code and raises its quantity;
        ' otherwise the part gets the next code from m_iCodeCounter. The code is written as
        ' GARDENIA_IDCODE, and optionally as part number and description.
        If cMainNode Is Nothing Then Exit Sub

        For i = 0 To cMainNode.Nodes.Count - 1
            Dim cNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cMainNode.Nodes(i)
            Dim cTShape As Object = cNode.DataKey
            Dim cBimelement As ValvaVik.IZElement = XFormTShapeToIZElement(cTShape)

            If (cTShape.instanceshape.Name.StartsWith("-") = False) And (cTShape.instanceshape.suppressed = False) Then
                Debug.Print(cNode.Text)

                If cNode.Key.StartsWith("CABINET") Or cNode.Key.StartsWith("ASSEMBLY") Then
                    Dim bReset As Boolean

                    bReset = True
                    ' The code counter restarts at the dialog's start value on each cabinet or
                    ' assembly node. It does not restart when bAllElement is set, or when the node
                    ' sits in a drawers, doors or frame assembly or is a subcabinet. Numbering
                    ' therefore runs across a whole cabinet, including its sub-parts.
                    If bAllElement = True Then bReset = False
                    Try
                        ' If the parent cannot be read, the remaining checks are skipped and
                        ' bReset keeps its current value.
                        If IsDrawersAssembly(cTShape.parent.instanceshape) Then
                            bReset = False
                        End If

                        If IsDoorsAssembly(cTShape.parent.instanceshape) Then
                            bReset = False
                        End If

                        If IsFrameAssembly(cTShape.parent.instanceshape) Then
                            bReset = False
                        End If

                        If IsSubCabinet(cTShape) Then
                            bReset = False
                        End If

                    Catch ex As Exception
                    End Try

                    If bReset = True Then
                        m_iCodeCounter = m_iStartCodeCounter
                    End If
                    ' Counts every cabinet and assembly node visited. This is the value <I>
                    ' expands to for the parts below it.
                    m_iCabinetCounter += 1
                    CodifyEqualElements(cNode, bAllElement)
                Else
                    If cTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then

                        'Se lo shape è contenuto in una subassembly che è sospresso allora anch'esso deve essere considerato supresso
                        Dim bParentModelSuppressed As Boolean = False
                        Try
                            bParentModelSuppressed = cTShape.parent.InstanceShape.suppressed
                        Catch ex As Exception
                        End Try


                        If cTShape.InstanceShape.suppressed = False And bParentModelSuppressed = False Then

                            Try
                                Dim strIDCode As String = ""

                                Dim defElement As New ElementDefinition(cBimelement, cTShape)
                                Dim defElemEqual As ElementDefinition
                                If m_bGARDENIAContinueNumbering = False Then
                                    ' The definitions list is searched with the same bAllElement
                                    ' flag. The rule for what counts as equal lives in
                                    ' ElementDefinition.
                                    defElemEqual = defElement.GetElementEqual(m_cElemDefinitions, defElement, bAllElement)
                                Else
                                    defElemEqual = Nothing
                                End If


                                If Not defElemEqual Is Nothing Then
                                    ' An equal part uses no new number. The first part's
                                    ' definition counts how many parts share its code.
                                    defElemEqual.Quantity = defElemEqual.Quantity + 1
                                    strIDCode = defElemEqual.Code
                                Else
                                    Dim strPrefix As String
                                    Dim strSuffix As String

                                    strPrefix = m_strCodePrefix
                                    strSuffix = m_strCodeSuffix
                                    EvaluateStrings(cTShape.instanceshape, cBimelement, strPrefix, strSuffix)
                                    ' Codes are built from the next number, the expanded prefix
                                    ' and suffix, and the fill character. The new definition joins
                                    ' the list so that later equal parts find it.
                                    defElement.SetNewCode(m_iCodeCounter + 1, strPrefix, strSuffix, m_strFillChar)
                                    m_cElemDefinitions.Add(defElement)

                                    strIDCode = defElement.Code
                                    m_iCodeCounter += 1
                                End If

                                Try
                                    If m_bSetPanelPN = True Then
                                        ' The part number is written only when the part is not
                                        ' locked. Auto code is turned off when part numbers are
                                        ' not being set.
                                        SetAutoCodeEnabled(cTShape.instanceshape, m_bSetPanelPN)
                                        If Not IsPartNumberLocked(cTShape.instanceshape) Then
                                            Dim cPart As ValvaVik.IZPart
                                            cPart = cBimelement
                                            cPart.BOMPartNumber = strIDCode
                                        End If
                                    Else
                                        SetAutoCodeEnabled(cTShape.instanceshape, False)
                                    End If
                                    If m_bLockPN = True Then
                                        ' Locking happens after the part number is written, so
                                        ' this run's code is the value that gets locked.
                                        SetPartNumberLocked(cTShape.instanceshape, True)
                                    End If

                                    If m_bSetPanelDescrByName = True Then
                                        Dim cPart As ValvaVik.IZPart
                                        cPart = cBimelement
                                        cPart.BOMDescription = cTShape.instanceshape.Name
                                    End If


                                Catch ex As Exception
                                End Try

                                ' This is written outside the inner Try, so GARDENIA_IDCODE is
                                ' still set when setting the part number or description fails.
                                Dim cCustomPropMgr As ValvaVik.IZCustomPropMgr
                                cCustomPropMgr = cBimelement.CustomProps(True)
                                If Not cCustomPropMgr Is Nothing Then
                                    cCustomPropMgr.AddCustomProp("GARDENIA_IDCODE", strIDCode, True)
                                End If

                                If Not m_cProgressBas Is Nothing Then
                                    If m_cProgressBas.Value + 1 > m_cProgressBas.Maximum Then
                                        m_cProgressBas.Maximum = m_cProgressBas.Maximum + 2
                                    End If
                                    m_cProgressBas.Value = m_cProgressBas.Value + 1
                                    m_cProgressBas.Refresh()
                                End If
                            Catch ex As Exception

                            End Try
                        End If 'If cTShape.InstanceShape.suppressed = False And bParentModelSuppressed = False
                    End If
                End If
            End If '(cTShape.instanceshape.Name.StartsWith("-") = False) And (cTShape.instanceshape.suppressed = False)
        Next
    End Sub

    ''' <summary>
    ''' Sets a number variable of the part's first variable component, but only when that
    ''' component's name variable reads "PROPanelXT". Shapes without variable components are left
    ''' unchanged.
    ''' </summary>
    Private Sub SetAutoCodeEnabled(ByVal objShapePart As Object, ByVal bstate As Boolean)

        Dim objVariable As Object

        If objShapePart.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count <= 0 Then
            Exit Sub
        End If

        objVariable = objShapePart.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

        If objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PROPanelXT" Then
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 90).Value = Val(bstate)
        End If
    End Sub

    ''' <summary>
    ''' Writes the definitions from pass two to a text file that it overwrites. After a '#' header
    ''' come one row per definition, with the part ID, shared code, quantity and path separated by
    ''' '|', and an end marker. Errors are shown in a message box, and the writer is closed in every
    ''' case.
    ''' </summary>
    Private Sub ExportElementDefinition(ByVal strFileName As String)
        Dim sStreamOutput As System.IO.StreamWriter = Nothing

        Try

            sStreamOutput = New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.Default)

            sStreamOutput.WriteLine("#")
            sStreamOutput.WriteLine("# **** Jalsario Engineering Export ElementDefinition ****")
            sStreamOutput.WriteLine("#")
            sStreamOutput.WriteLine("#")
            sStreamOutput.WriteLine("#")
            sStreamOutput.WriteLine("# GARDENIA_ID | GARDENIA_IDCODE | Quantity | PathName")

            For i = 0 To m_cElemDefinitions.Count - 1
                Dim defElem As ElementDefinition = m_cElemDefinitions(i)
                sStreamOutput.Write(defElem.OKEID & "|")
                sStreamOutput.Write(defElem.Code & "|")
                sStreamOutput.Write(defElem.Quantity & "|")
                sStreamOutput.WriteLine(defElem.PathName)
            Next

            sStreamOutput.WriteLine("# EndOfFile")
            sStreamOutput.Flush()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not sStreamOutput Is Nothing Then sStreamOutput.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Expands tokens in the prefix and suffix, both passed ByRef. &lt;T&gt; becomes the panel
    ''' material type, &lt;N&gt; the element name and &lt;I&gt; the current cabinet counter.
    ''' &lt;S&gt; becomes the cabinet system, &lt;C&gt; the cabinet name, &lt;CN&gt; the cabinet BOM
    ''' part number and &lt;A&gt; the name above the main assembly. Each token is replaced only if
    ''' it occurs, and a token that cannot be resolved becomes an empty string. For example,
    ''' "&lt;N&gt;-" with the name "Side" gives "Side-".
    ''' </summary>
    Private Sub EvaluateStrings(ByVal objShape As Object, ByVal cIZelm As ValvaVik.IZElement, ByRef strPrefix As String, ByRef strSuffix As String)
        'Gestione del prefisso e del suffisso con elementi variabili (<T> = tipo, <N>=nome, <I>=indice corrente(numero del cabinet...), <S>=sistema di apertura (composto da classe W e P) , <C> = parte di tabella cabinet
        'Tipo
        If strPrefix.Contains("<T>") Or strSuffix.Contains("<T>") Then
            ' Only the three panel kinds have a material type. For any other shape, <T> is
            ' removed.
            If IsShapeAPanel(objShape) Then
                Dim pannelloElem As GARDENIAPannello.Pannello


                pannelloElem = New GARDENIAPannello.Pannello(cIZelm, objShape)
                strPrefix = strPrefix.Replace("<T>", pannelloElem.MaterialType)
                strSuffix = strSuffix.Replace("<T>", pannelloElem.MaterialType)
            ElseIf IsShapeAGenericPanel(objShape) Then

                Dim genericElement As GARDENIAPannello.Generic


                genericElement = New GARDENIAPannello.Generic(cIZelm, objShape)
                strPrefix = strPrefix.Replace("<T>", genericElement.MaterialType)
                strSuffix = strSuffix.Replace("<T>", genericElement.MaterialType)

            ElseIf IsShapeACurvedPanel(objShape) Then

                Dim genericElement As GARDENIAPannello.Curved

                genericElement = New GARDENIAPannello.Curved(cIZelm, objShape)
                strPrefix = strPrefix.Replace("<T>", genericElement.MaterialType)
                strSuffix = strSuffix.Replace("<T>", genericElement.MaterialType)
            Else
                strPrefix = strPrefix.Replace("<T>", "")
                strSuffix = strSuffix.Replace("<T>", "")
            End If
        End If


        'Nome
        If strPrefix.Contains("<N>") Or strSuffix.Contains("<N>") Then
            strPrefix = strPrefix.Replace("<N>", cIZelm.Name)
            strSuffix = strSuffix.Replace("<N>", cIZelm.Name)
        End If
        If strPrefix.Contains("<I>") Or strSuffix.Contains("<I>") Then
            ' The Integer is converted to text, so a counter of 4 turns "P<I>-" into "P4-".
            strPrefix = strPrefix.Replace("<I>", m_iCabinetCounter)
            strSuffix = strSuffix.Replace("<I>", m_iCabinetCounter)
        End If

        'Sistema
        If strPrefix.Contains("<S>") Or strSuffix.Contains("<S>") Then
            Try
                Dim strCabinetSystem As String


                strCabinetSystem = ""

                Dim cTShapeSub As Object
                Dim cCustomPropMgr As ValvaVik.IZCustomPropMgr

                ' The shape is found again from the element on the application's active page, and
                ' the walk up starts from that shape.
                Dim cTShape As Object = XformIZElementToTShape(objShape.application.activepage, cIZelm)

                cTShapeSub = cTShape.parent
                Try


                    ' The loop climbs parents until reading the next parent throws, which ends it
                    ' through the inner Catch. Because it does not stop at the first match, the
                    ' outermost cabinet's system wins.
                    While True
                        If IsAssemblyCabinet(cTShapeSub.instanceshape) Then

                            Dim cIZCabinet As ValvaVik.IZElement
                            Dim objCustomPropCab As Object

                            cIZCabinet = XFormTShapeToIZElement(cTShapeSub)
                            cCustomPropMgr = cIZCabinet.CustomProps(True)
                            If Not cCustomPropMgr Is Nothing Then
                                objCustomPropCab = cCustomPropMgr.GetValueByName("GARDENIA_CABSYSTEM")
                                strCabinetSystem = objCustomPropCab.ToString
                            End If
                        End If
                        cTShapeSub = cTShapeSub.parent
                    End While

                Catch ex As Exception
                    ' Errore intenzionale
                End Try
                strPrefix = strPrefix.Replace("<S>", strCabinetSystem)
                strSuffix = strSuffix.Replace("<S>", strCabinetSystem)
            Catch ex As Exception 'try per evitare messaggio di errore nel caso in cui lo shape non sia all'.. interno di un Cabinet

            End Try
        End If


        'Cabinet
        If strPrefix.Contains("<C>") Or strSuffix.Contains("<C>") Then
            Try
                Dim strCabinetName As String


                strCabinetName = ""

                Dim cTShapeSub As Object

                Dim cTShape As Object = XformIZElementToTShape(objShape.application.activepage, cIZelm)

                ' Unlike <S>, this walk starts at the shape itself. It also keeps climbing, so the
                ' outermost cabinet's name is used.
                cTShapeSub = cTShape
                Try
                    While True
                        If IsAssemblyCabinet(cTShapeSub.instanceshape) Then

                            strCabinetName = cTShapeSub.instanceshape.name

                        End If
                        cTShapeSub = cTShapeSub.parent
                    End While
                Catch ex As Exception
                    ' Errore intenzionale
                End Try
                strPrefix = strPrefix.Replace("<C>", strCabinetName)
                strSuffix = strSuffix.Replace("<C>", strCabinetName)
            Catch ex As Exception 'try per evitare messaggio di errore nel caso in cui lo shape non sia all'.. interno di un Cabinet
            End Try
        End If

        ' "<CN>" is not matched by the earlier "<C>" test, because "<C>" is not a substring of
        ' "<CN>".
        If strPrefix.Contains("<CN>") Or strSuffix.Contains("<CN>") Then
            Try
                Dim strNameCab As String


                strNameCab = ""

                Dim cTShapeSub As Object
                Dim cCabinetAssembly As ValvaVik.IZAssembly

                Dim cTShape As Object = XformIZElementToTShape(objShape.application.activepage, cIZelm)

                cTShapeSub = cTShape
                Try
                    While True
                        ' Reads the BOM part number of each cabinet up the chain. The last one
                        ' found, the outermost, is used.
                        If IsAssemblyCabinet(cTShapeSub.instanceshape) Then

                            cCabinetAssembly = XFormTShapeToIZElement(cTShapeSub)
                            If Not cCabinetAssembly Is Nothing Then
                                strNameCab = cCabinetAssembly.BOMPartNumber
                            End If
                        End If
                        cTShapeSub = cTShapeSub.parent
                    End While
                Catch ex As Exception
                    ' Errore intenzionale
                End Try
                strPrefix = strPrefix.Replace("<CN>", strNameCab)
                strSuffix = strSuffix.Replace("<CN>", strNameCab)
            Catch ex As Exception 'try per evitare messaggio di errore nel caso in cui lo shape non sia all'.. interno di un Cabinet
            End Try
        End If

        'Assembly
        If strPrefix.Contains("<A>") Or strSuffix.Contains("<A>") Then
            Try
                Dim strAssemblyName As String


                strAssemblyName = ""

                Dim cTShapeSub As Object

                Dim cTShape As Object = XformIZElementToTShape(objShape.application.activepage, cIZelm)

                cTShapeSub = cTShape
                Try
                    While True
                        ' This walk stops at the first main assembly cabinet and takes the name of
                        ' that cabinet's parent. If no such cabinet is found, <A> becomes an empty
                        ' string.
                        If IsMainAssemblyCabinet(cTShapeSub.instanceshape) Then
                            Try
                                Dim cTShapeCab As Object

                                cTShapeCab = cTShapeSub.parent
                                strAssemblyName = cTShapeCab.instanceshape.name
                                Exit While
                            Catch ex As Exception

                            End Try
                        End If
                        cTShapeSub = cTShapeSub.parent
                    End While

                Catch ex As Exception
                    ' Errore intenzionale
                End Try
                strPrefix = strPrefix.Replace("<A>", strAssemblyName)
                strSuffix = strSuffix.Replace("<A>", strAssemblyName)
            Catch ex As Exception 'try per evitare messaggio di errore nel caso in cui lo shape non sia all'.. interno di un Cabinet
            End Try
        End If

    End Sub

End Class
