Imports System.Runtime.InteropServices

Imports IRONCAD
Imports IRONCAD.Interop
Imports DordaTra
Imports DordaTra.interop
Imports interop
Imports ICApiCtl
Imports icaocommon

Partial Public Class Hardware


#Region "Declarations"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Handles the hardware-copy drag-and-drop. It first requires a valid license, then collects
    ''' the selected hardware assemblies. A right-button drag places copies straight onto the face
    ''' that was hit; otherwise the copy dialog opens. pDragDropHook is late bound, so its members
    ''' are resolved at run time.
    ''' </summary>
    Public Sub OnDragDrop_CopyHW(ByVal pDragDropHook As Object)
        'Implementation of the event Drag&Drop.
        Dim iLicFeatureID As Integer = 10 'SollaTra

        '###############
        'New check of the license file
        Dim isValid = False
        ' The license file is expected in the application folder. When it is absent, the file
        ' check is skipped and isValid stays False, so the hardware key check below decides.
        Dim slPath = GetAppFolder() + "\JalsarioEng.lic"
        Dim slFileExist As Boolean = My.Computer.FileSystem.FileExists(slPath)
        If (slFileExist = True) Then
            Dim objLic As JalsarioMain.JalsarioLic = New JalsarioMain.JalsarioLic()
            Dim iResult As Long = 0
            Dim iCheck As Long = 0
            objLic.SilentMode = False 'IN CASE IS NOT VALID (EXPIRED O CONNECTION CHANGED) A MESSAGE WILL BE SHOWN TO THE USER
            iResult = objLic.verifyGARDENIALicense(slPath, "", iCheck)
            ' The file is accepted only when the verify result minus the returned check value
            ' equals this fixed constant; any other difference leaves isValid False and shows an
            ' error.
            If (iResult - iCheck <> 90929500) Then 'See verify function into License to understand the alghoritm of validation
                isValid = False
            Else 'Conbtrol is ok so file is valid
                isValid = True
            End If
            ' The license object is released before the error message so the key check below
            ' starts with a fresh object.
            objLic = Nothing
            If (isValid = False) Then
                MessageBox.Show("LicenseFile is not valid !" & vbCrLf & "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        'If still the license is not valid then check the Key
        If (isValid = False) Then
            ' Fallback check: the key library is created on the Bin subfolder of the application
            ' and asked whether feature iLicFeatureID (10) is licensed.
            Dim objLic As GARDENIASafeLib.SafeLib = New GARDENIASafeLib.SafeLib(GetAppFolder() & "\Bin\")
            If objLic.verifyLicensedFeature(iLicFeatureID) Then
                isValid = True
            Else
                ' When the key is reported as not connected, the license file is verified once
                ' more with a new license object. Any other key failure shows the status text from
                ' GetReportStatus instead.
                If objLic.IsKeyNotConnected() Then
                    Dim objNewLic As JalsarioMain.JalsarioLic = New JalsarioMain.JalsarioLic()
                    Dim iResult As Long = 0
                    Dim iCheck As Long = 0
                    objNewLic.SilentMode = False 'IN CASE IS NOT VALID (EXPIRED O CONNECTION CHANGED) A MESSAGE WILL BE SHOWN TO THE USER
                    ' Runs the same verification as the first check on the same slPath, so the
                    ' same acceptance rule applies.
                    iResult = objNewLic.verifyGARDENIALicense(slPath, "", iCheck)
                    If (iResult - iCheck <> 90929500) Then 'See verify function into License to understand the alghoritm of validation
                        isValid = False
                    Else 'Conbtrol is ok so file is valid
                        isValid = True
                    End If
                    objNewLic = Nothing
                    If (isValid = False) Then
                        MessageBox.Show("License not found !" & vbCrLf & "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    ' The key library's report text is added to the message so the support contact
                    ' can see the key status.
                    Dim slError As String = objLic.GetReportStatus()
                    MessageBox.Show("Error reading the HWKey !" & vbCrLf & slError & vbCrLf & vbCrLf & "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    isValid = False
                End If
            End If
        End If

        ' Nothing below runs without a license from the file or the key.
        If isValid = False Then
            Exit Sub
        End If
        '###############

        If Not (AreAllDialogClosed(pDragDropHook.application)) Then
            ' Stops when AreAllDialogClosed returns False for the host application.
            Exit Sub
        End If

        ' Holds the selected tree shapes that IsAssemblyHW accepts; these are the hardware
        ' assemblies that will be copied.
        Dim cArrayTempWorking As ArrayList
        cArrayTempWorking = New ArrayList()

        ' These three are filled from the first accepted hardware only: its grandparent component,
        ' its parent, and the part it is associated with.
        Dim objAssComp As Object = Nothing
        Dim objAssCabinet As Object = Nothing
        Dim objFaceSelected As Object = Nothing

        ' Work starts only when at least one shape is selected. The loop below then walks the
        ' tree-shape selection, which is 1-based.
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            ' The page and application are kept in fields because the placement helpers and the
            ' dialog use them later.
            m_objPage = pDragDropHook.application.activepage
            m_cIZBaseApp = pDragDropHook.page.application

            Dim iItem As Integer
            Dim i As Integer = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Count
            For iItem = 1 To i
                Dim oSelected As Object = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Item(iItem)
                If IsAssemblyHW(oSelected.InstanceShape) Then
                    cArrayTempWorking.Add(oSelected)
                    If objAssComp Is Nothing Then
                        ' Errors reading the parents are swallowed. objAssComp then stays Nothing
                        ' and the selection is rejected just below.
                        Try
                            objAssComp = oSelected.Parent.Parent
                            objAssCabinet = oSelected.Parent
                            objFaceSelected = getPartAssociatedToHW(oSelected)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next
            ' Rejected when no hardware was accepted or when the first one's grandparent could not
            ' be read. Or evaluates both sides, which is harmless here.
            If cArrayTempWorking.Count = 0 Or objAssComp Is Nothing Then
                MessageBox.Show(My.Resources.SN_WRONGSELECTIONFORCOPY,
                               "Jalsario Engineering",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A tsid of 0 is treated as no real component (GetHWAssemblyParent treats it as the
            ' page), so the grandparent must be a component in the scene.
            Dim lID As Long = 0
            Try
                lID = objAssComp.tsid
            Catch ex As Exception

            End Try
            If lID = 0 Then
                MessageBox.Show(My.Resources.SN_WRONGSELECTONFORCOPY1,
                                "Jalsario Engineering",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The right button means direct placement on the face under the cursor; any other drop
            ' opens dlgHWCopy.
            If pDragDropHook.RightButtonDown Then
                'We add the possibility of placing hardware in multiplacement on parts in an assembly
                If pDragDropHook.HitElementType <> EyeHitElementTypes.triElementHitTypeFace Then
                    Exit Sub
                End If
                ' InitPlacement sets m_objTShapePart to the hit part. Each copy is added as a
                ' child of that part's parent assembly.
                If InitPlacement(pDragDropHook, True) Then
                    Dim objAss As Object = m_objTShapePart.parent
                    Dim cIZAss As valvaVik.IZAssembly
                    cIZAss = XFormTShapeToIZElement(objAss)

                    Dim bd_On_BaseComp As Object
                    bd_On_BaseComp = Nothing
                    ' Parameters are backed up on the target part's grandparent component. When
                    ' that lookup fails, they are backed up on the part itself.
                    Try
                        bd_On_BaseComp = m_objTShapePart.parent.parent.instanceshape
                    Catch ex As Exception
                        bd_On_BaseComp = m_objTShapePart.instanceshape
                    End Try
                    Dim aBP As BackupParams
                    aBP = New BackupParams(bd_On_BaseComp)

                    ' ExportHmt before the loop and RestoreParams after it bracket every
                    ' placement, so that component's parameters are restored once, at the end.
                    aBP.ExportHmt(Nothing)

                    For i = 0 To cArrayTempWorking.Count - 1
                        Dim objHWAssTShape As Object = cArrayTempWorking(i)
                        ' The position expressions are read from the source hardware before
                        ' copying so they can be applied to the copy.
                        Dim strXParam As String = GetShapeParamExpression_X(objHWAssTShape.instanceshape)
                        Dim strYParam As String = GetShapeParamExpression_Y(objHWAssTShape.instanceshape)

                        Dim cIZElem As valvaVik.IZElement = XFormTShapeToIZElement(objHWAssTShape)
                        Dim cIZSceneElem As valvaVik.IZSceneElement
                        cIZSceneElem = cIZElem

                        Dim cZMathMat As valvaVik.ZMathMatrix
                        cZMathMat = New valvaVik.ZMathMatrix

                        Dim arrIZElementLinks As Array
                        ' One link of the source element is created with a new matrix, and the
                        ' first array entry is the copy. Unlink is then called on the source scene
                        ' element.
                        arrIZElementLinks = cIZSceneElem.CreateLinks(1, cZMathMat)
                        Dim cIZElementLink As valvaVik.IZElement
                        cIZElementLink = arrIZElementLinks(0)
                        Dim cIZSceneElement As valvaVik.IZSceneElement
                        cIZSceneElement = cIZElementLink
                        cIZSceneElem.Unlink()

                        ' The copy is turned back into a shape on the active page. Its instance
                        ' shape becomes the current hardware assembly for the setters that follow.
                        Dim objHWPartial As Object = XformIZElementToTShape(m_objTShapePart.instanceshape.application.activepage, cIZElementLink)
                        'Placed the first hardwareassembly
                        m_objAssElements = objHWPartial.instanceshape
                        cIZAss.AddChild(cIZElementLink)
                        SetAttributesToPart()
                        ' Stores m_lIDPart on the copy, so getPartAssociatedToHW can later find
                        ' the part it belongs to.
                        SetIDOfAssociatedPart(m_lIDPart)

                        ' Configuration and axis direction are read from m_cIZAssElements, which
                        ' this loop does not assign.
                        GetConfigurationsFromHWAssembly(m_cIZAssElements)
                        Dim iAxDir As Integer = GetAXDirectionFromHWAssembly(m_cIZAssElements)
                        ' When the hardware axis differs from the placement direction, local X and
                        ' Y are swapped and the copied expressions cross over. For example, X=100
                        ' and Y=40 become X=40 and Y=100, and the X expression is set as the Y
                        ' parameter.
                        If iAxDir <> m_iAxPlacementDir Then
                            Dim dblBck As Double = m_dblLocalX
                            m_dblLocalX = m_dblLocalY
                            m_dblLocalY = dblBck
                            'Set Position Parameters
                            If strXParam <> "" Then SetParamExpression_Y(strXParam)
                            If strYParam <> "" Then SetParamExpression_X(strYParam)
                        Else
                            If strXParam <> "" Then SetParamExpression_X(strXParam)
                            If strYParam <> "" Then SetParamExpression_Y(strYParam)
                        End If
                        ' The local origin is set first, then the assembly position, and then
                        ' PlaceHWOnPart recomputes the placement.
                        SetLocalOriginPosition(m_dblLocalX, m_dblLocalY, m_dblLocalZ)

                        SetHWAssemblyPosition()

                        'Update placement
                        PlaceHWOnPart(True)
                    Next
                    aBP.RestoreParams(bd_On_BaseComp)
                End If
            Else
                ' The dialog path needs the part associated with the first hardware. That part
                ' becomes m_objTShapePart and is highlighted below.
                If objFaceSelected Is Nothing Then
                    MessageBox.Show(My.Resources.SN_WRONGSELECTIONFORCOPY,
                                    "Jalsario Engineering",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim pDialog_HWCopy As New dlgHWCopy
                pDialog_HWCopy.SollaTra = Me
                pDialog_HWCopy.ICBaseApp = m_cIZBaseApp
                pDialog_HWCopy.SelectedAssembly = objAssComp
                pDialog_HWCopy.SelectedPart = objFaceSelected
                pDialog_HWCopy.ArraySelectedHW = cArrayTempWorking
                m_objTShapePart = objFaceSelected
                ' All parts are made transparent and the chosen part's surface is set to 35 before
                ' the redraw, so the target stands out.
                setAllPartsInAssemblyTransparent(True)
                SetSurfaceTransparent(objFaceSelected.InstanceShape, 35)
                m_objPage.UpdateDisplay()


                Dim objApp As Object
                objApp = m_objPage.application
                ' The host window handle is wrapped so the dialog is modeless but owned by the
                ' host window. This method returns while the dialog stays open.
                m_iHwnd = objApp.hwnd
                ' We use a utility class to wrap the Int64 IronCAD window handle 
                ' as a .Net IWin32Window.
                Dim aParentWindow As New Win32HWNDWrapper(m_iHwnd)
                pDialog_HWCopy.Show(aParentWindow)
            End If
        Else
            ' Also reached when no shape is selected at all.
            MessageBox.Show(My.Resources.SN_WRONGSELECTIONFORCOPY,
                            "Jalsario Engineering",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
        End If


    End Sub

    ''' <summary>
    ''' Copies every hardware assembly in cArrayHW onto every part in cArrSelected. All copies sit
    ''' inside one backup and restore of objAssCabinet's parameters.
    ''' </summary>
    Public Sub CopyHWToSelectedElements(ByVal cArrSelected As ArrayList, _
                                        ByVal cArrayHW As ArrayList, _
                                        ByVal objAssCabinet As Object)
        If cArrSelected.Count > 0 Then

            ' The wait cursor is reset to the default after the block, even when nothing was
            ' copied.
            Cursor.Current = Cursors.WaitCursor
            Dim aBP As BackupParams
            aBP = New BackupParams(objAssCabinet)

            aBP.ExportHmt(Nothing)

            Dim i As Integer
            For i = 0 To cArrSelected.Count - 1
                ' Each selected part in turn becomes m_objTShapePart, and its copies go into that
                ' part's parent assembly.
                m_objTShapePart = cArrSelected(i)
                Dim objAss As Object = m_objTShapePart.parent
                Dim cIZAss As valvaVik.IZAssembly
                cIZAss = XFormTShapeToIZElement(objAss)

                Dim j As Integer
                For j = 0 To cArrayHW.Count - 1
                    Dim objHWAssTShape As Object = cArrayHW(j)

                    ' The source hardware's grid multi-placement flag is read before copying and
                    ' set again on the copy.
                    Dim bGridPlacement As Boolean = GetGridMultiPlacement(objHWAssTShape.instanceshape)
                    Dim cIZElem As valvaVik.IZElement = XFormTShapeToIZElement(objHWAssTShape)
                    Dim cIZSceneElem As valvaVik.IZSceneElement
                    cIZSceneElem = cIZElem

                    Dim cZMathMat As valvaVik.ZMathMatrix
                    cZMathMat = New valvaVik.ZMathMatrix

                    Dim arrIZElementLinks As Array
                    ' The same link-then-unlink copy as the right-drag path. Here the copy is kept
                    ' in m_cIZAssElements for the setters that follow.
                    arrIZElementLinks = cIZSceneElem.CreateLinks(1, cZMathMat)
                    Dim cIZElementLink As valvaVik.IZElement
                    cIZElementLink = arrIZElementLinks(0)
                    Dim cIZSceneElement As valvaVik.IZSceneElement
                    cIZSceneElement = cIZElementLink
                    cIZSceneElem.Unlink()

                    ' Unlike the right-drag path, no X/Y expressions are carried over. Placement
                    ' is recomputed by UpdateHWPlacements once per part, after all of that part's
                    ' hardware has been added.
                    m_cIZAssElements = cIZElementLink
                    cIZAss.AddChild(m_cIZAssElements)

                    Dim objHWPartial As Object = XformIZElementToTShape(m_objTShapePart.instanceshape.application.activepage, m_cIZAssElements)

                    m_objAssElements = objHWPartial.instanceshape
                    SetGridMultiPlacement(m_objAssElements, bGridPlacement)

                    ' The part's SystemID is the id stored on each copy as its associated part.
                    m_lIDPart = m_objTShapePart.InstanceShape.SystemID

                    SetAttributesToPart()
                    SetIDOfAssociatedPart(m_lIDPart)
                Next

                ' The flag is set to True just before the per-part placement update.
                m_bUpdatePlacement = True
                UpdateHWPlacements(m_objTShapePart)

            Next
            aBP.RestoreParams(objAssCabinet)
        End If
        Cursor.Current = Cursors.Default

        ' The caller's list is emptied here, so it cannot be reused after the call.
        cArrSelected.Clear()
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns the part whose id is stored on the hardware, searched among the children of the
    ''' hardware's parent that are parts. Returns Nothing when the id is not positive, when no part
    ''' is found, or on any error.
    ''' </summary>
    Private Function getPartAssociatedToHW(ByVal objHWAssTShape As Object) As Object
        Dim objPart As Object = Nothing

        Try
            ' GetIDOfAssociatedPart takes no argument, so m_cIZAssElements must be set first. The
            ' field keeps this value after the call.
            m_cIZAssElements = XFormTShapeToIZElement(objHWAssTShape)
            Dim lID As Long = GetIDOfAssociatedPart()
            If lID > 0 Then
                Dim objCab As Object = objHWAssTShape.parent
                objPart = findTShapePartInAssembly(objCab.childshapes, EyeAssemblyComponentTypes.triPart, lID)

                If Not (objPart Is Nothing) Then
                    getPartAssociatedToHW = objPart
                    Exit Function
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Walks up from the given shape, itself included, to the first shape whose first variable is
    ''' named "HWAssembly". Returns Nothing when the walk reaches a tsid of 0 or an error occurs.
    ''' </summary>
    Private Function GetHWAssemblyParent(ByVal objTShapeHWComp As Object) As Object
        GetHWAssemblyParent = Nothing

        Dim objCurrentComp As Object
        Try
            objCurrentComp = objTShapeHWComp
            While (True) 'We exit when we find the root or the part
                Dim bIsHWAssembly As Boolean = False
                'First we check if the shape has variables
                If objCurrentComp.InstanceShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                    Dim objVariable As Object
                    ' Only the first variable component is checked; other variables on the shape
                    ' are ignored.
                    objVariable = objCurrentComp.InstanceShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                    'We check if the variables is HWAssembly
                    If (objVariable.Variable(EyeVariableComponentVariables.triName, 1).Value = "HWAssembly") Then
                        bIsHWAssembly = True
                        Return objCurrentComp
                    End If
                End If
                If bIsHWAssembly = False Then 'We check the parent 
                    objCurrentComp = objCurrentComp.parent
                    ' A tsid of 0 marks the page, where the walk ends without a result.
                    If (objCurrentComp.tsid = 0) Then
                        'Exit the loop because we are in the Page 
                        Exit While
                    End If
                End If
            End While
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Finds the hardware assembly that contains the component, loads its attributes, finds its
    ''' associated part among its siblings and applies strPosParam. Returns True only when every
    ''' step succeeds.
    ''' </summary>
    Public Function UpdateHWComponent(ByVal objTShapeHWComp As Object, _
                                      ByVal strPosParam As String) As Boolean
        UpdateHWComponent = False

        Try
            Dim objHWAssembly As Object = GetHWAssemblyParent(objTShapeHWComp)
            If Not objHWAssembly Is Nothing Then
                ' The field assignments here stay in place even when a later step fails and False
                ' is returned.
                m_objAssElements = objHWAssembly.instanceshape
                m_cIZAssElements = XFormTShapeToIZElement(objHWAssembly)

                'Get relevant attributes from part
                If GetAttributesFromHWAssembly(m_cIZAssElements) = True Then
                    'We find the Part 
                    If m_lIDPart > 0 Then
                        'Get reference parent to obtain arrangements
                        'Find the part
                        m_objTShapePart = findTShapePartInAssembly(objHWAssembly.Parent.ChildShapes, _
                                                                       EyeAssemblyComponentTypes.triPart, _
                                                                       m_lIDPart)
                        If Not m_objTShapePart Is Nothing Then
                            ' Reached only when the associated part was found. Any exception along
                            ' the way leaves the result False.
                            SetParametricalPosition(strPosParam)
                            UpdateHWComponent = True
                            Exit Function
                        End If

                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

#End Region

End Class
