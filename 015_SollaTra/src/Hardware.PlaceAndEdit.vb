Option Strict Off
Option Explicit On

Imports interop.ValvaVik
Imports ICAOCommon

''' <summary>
''' The members of Hardware that the other pieces and the dialogs call: the end of every
''' placement, the host's double-click, editing an assembly in the placement dialog, the library
''' manager's placement and the refresh of the hardware of a panel.
''' </summary>
Partial Public Class Hardware

#Region "Placement"

    ''' <summary>
    ''' Places the hardware of the current configurations on m_objTShapePart, drilling when
    ''' m_bApplyDrills is set, and writes the assembly's position, attributes and edit behaviour.
    ''' True works on the current assembly (drop, reload, copy); False starts a new assembly for a
    ''' new part.
    ''' </summary>
    Private Function PlaceHWOnPart(ByVal bOnCurrentAssembly As Boolean) As Boolean
        If Not bOnCurrentAssembly Then
            m_objAssElements = Nothing
            m_cIZAssElements = Nothing
        End If

        If Not PlaceHWComponents(0, True, m_bApplyDrills) Then Return False

        SetHWAssemblyPosition()
        SetAttributesToHWAssembly(m_cIZAssElements)
        SetAttributesToPart()
        SetEditBehaviorToAssembly()

        Return True
    End Function

    ''' <summary>
    ''' Places the library element Hardware\Models\strHWDir\strHWFile under the drop parent, at
    ''' the position and rotation the library manager's drop computed.
    ''' </summary>
    Public Sub PlaceSingleHW(ByVal strHWDir As String, ByVal strHWFile As String)
        If m_objShapeParent Is Nothing Or strHWFile = "" Then Exit Sub

        Dim strFile As String = strHWFile
        If Not My.Computer.FileSystem.FileExists(strFile) Then
            Dim strLibFolder As String = Utils.GetLibraryFolder()
            If Not strLibFolder.EndsWith("\") Then strLibFolder += "\"
            strFile = strLibFolder & "Hardware\Models\" & strHWDir & "\" & strHWFile
        End If
        If Not My.Computer.FileSystem.FileExists(strFile) Then Exit Sub

        ' On the page the element is imported into the scene, in a selected group it is added to
        ' the group.
        Dim cIZElement As IZElement
        If m_objShapeParent Is m_objPage.shape Then
            Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
            cIZElement = cIZSceneDoc.ImportModel(strFile, False)
        Else
            Dim cIZParent As IZAssembly = Utils.XformShapeToIZElement(m_objShapeParent)
            cIZElement = cIZParent.AddChildFromExternalFile(strFile, False)
        End If
        If cIZElement Is Nothing Then Exit Sub

        AddFileAttributes(strFile, cIZElement)

        Dim objTShape As Object = Utils.XformIZElementToTShape(m_objPage, cIZElement)
        Dim objShape As Object = objTShape.InstanceShape
        Utils.SetShapePosition(objShape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
        Utils.SetShapeRotation(objShape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
        objShape.Update()

        m_objPage.Update()
    End Sub

    ''' <summary>
    ''' Opens the placement dialog on the hardware configurations of a panel, on the panel and face
    ''' hit by the drop that opened the library manager: strConfigName loads a saved configuration
    ''' list (none: the current ones), iIdxConfig selects the active one.
    ''' </summary>
    Public Sub OpenPanelHWConfiguration(ByVal strConfigName As String, ByVal iIdxConfig As Integer)
        If m_objDropHook IsNot Nothing Then InitPlacement(m_objDropHook, True)
        If strConfigName <> "" Then
            Dim cConfigs As New ArrayList
            Dim bSingle As Boolean
            If DataUtils.populateHWConfigs(strConfigName, cConfigs, bSingle) Then
                m_cConfigurations = cConfigs
                m_bGridMultiPlacement = Not bSingle
            End If
        End If
        m_iIdxConfig = iIdxConfig

        Dim dlg As New dlgHWPlacement
        dlg.ICBaseApp = m_cIZBaseApp
        dlg.Hardware = Me
        dlg.Show(New Win32HWNDWrapper(New System.IntPtr(m_iHwnd)))
    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' Called by the host when a hardware assembly is double-clicked: the assembly is opened for
    ''' editing in the placement dialog.
    ''' </summary>
    Public Sub DblClick(ByVal objShape As Object, ByVal lx As Long, ByVal ly As Long)
        Dim objApp As Object = objShape.application
        m_objPage = objApp.activepage
        m_cIZBaseApp = objApp
        m_iHwnd = objApp.hwnd

        Dim objTShape As Object = Utils.XFormShapeToTreeShape(m_objPage, objShape)
        If EditHWAssembly(objTShape) Then
            Dim dlg As New dlgHWPlacement
            dlg.ICBaseApp = m_cIZBaseApp
            dlg.Hardware = Me
            dlg.TreeShapeToAnalize = objTShape
            dlg.OnEdit = True
            dlg.DisplayHWTree = False
            dlg.Show(New Win32HWNDWrapper(New System.IntPtr(m_iHwnd)))
        End If
    End Sub

    ''' <summary>
    ''' Loads a placed hardware assembly for editing: its part, attributes, configurations and the
    ''' transform of its face and vertex. False when the shape is no hardware assembly or its part
    ''' is gone.
    ''' </summary>
    Public Function EditHWAssembly(ByVal objTShapeHWAss As Object) As Boolean
        EditHWAssembly = False
        Try
            If Not IsAssemblyHW(objTShapeHWAss.InstanceShape) Then Exit Function

            m_objAssElements = objTShapeHWAss.InstanceShape
            m_cIZAssElements = Utils.XFormTShapeToIZElement(objTShapeHWAss)

            m_lIDPart = GetIDOfAssociatedPart()
            If m_lIDPart <= 0 Then Exit Function
            m_objTShapePart = findTShapePartInAssembly(objTShapeHWAss.Parent.ChildShapes, DordaTra.EyeShapeTypes.triCompoundShape, m_lIDPart)
            If m_objTShapePart Is Nothing Then Exit Function

            m_cConfigurations.Clear()
            m_iIdxConfig = 0
            m_iTypeHardware = GetTypeOfHardware(m_objAssElements)
            m_bGridMultiPlacement = GetGridMultiPlacement(m_objAssElements)
            If Not GetAttributesFromHWAssembly(m_cIZAssElements) Then Exit Function

            m_bOnEdit = True

            Dim cIZElement As IZElement = Utils.XFormTShapeToIZElement(m_objTShapePart)
            Dim cIZPart As IZPart = cIZElement
            m_cIZBody = cIZPart.GetBody(True)
            m_cIZBodyEdge = m_cIZBody

            If Not m_bPlacementOnEdge Then
                Dim cBodyFace As IZBodyFace = m_cIZBody
                Dim liFaceIds As Object = m_cIZBody.GetFaceIds()
                m_lSelectedFace = liFaceIds(m_iIdxSelectedFace)
                Dim vertices As Object = GetExternalVertex(cBodyFace, m_lSelectedFace)
                m_iVertices = UBound(vertices, 1)

                Dim cPoint As ZMathPoint = Nothing
                Dim mathVect As ZMathVector = Nothing
                cBodyFace.GetFaceMidInfo(m_lSelectedFace, cPoint, mathVect)
                Dim cFaceRotMtrx As ICMatrix4d = GetFaceRotationMtrx(cPoint.X, cPoint.Y, cPoint.Z, mathVect.X, mathVect.Y, mathVect.Z)
                cFaceRotMtrx.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)
                Dim cFacePartRotMtrx As ICMatrix4d = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cFaceRotMtrx)
                cFacePartRotMtrx.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

                SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)
                m_bIsFaceTOPorBOTTOM = IsFaceTOPorBOTTOM()
                GetPositionParameters()
            End If

            EditHWAssembly = True
        Catch ex As Exception
            EditHWAssembly = False
        End Try
    End Function

    ''' <summary>
    ''' Ends a placement or an edit: removes the origin and arrow markers, shows the part again and
    ''' lets go of the assembly.
    ''' </summary>
    Public Sub TerminateClass()
        ' The hardware placed or edited keeps its configurations and its link to the part; a new
        ' placement asked for on the opposite side too gets its copy there (mirrored if asked).
        If m_cIZAssElements IsNot Nothing And m_objTShapePart IsNot Nothing Then
            Try
                SetAttributesToHWAssembly(m_cIZAssElements)
                SetAttributesToPart()
                SetEditBehaviorToAssembly()
                If m_bApplyOnOppositeSide Then PlaceHWOnOppositeSide()
            Catch ex As Exception
            End Try
        End If

        Dim cSceneUtils As New SceneUtils
        If m_objOriginShape IsNot Nothing Then
            Try
                cSceneUtils.DeleteShape(m_objOriginShape)
            Catch ex As Exception
            End Try
            m_objOriginShape = Nothing
        End If
        If m_objArrowShape IsNot Nothing Then
            Try
                cSceneUtils.DeleteShape(m_objArrowShape)
            Catch ex As Exception
            End Try
            m_objArrowShape = Nothing
        End If
        If m_objTShapePart IsNot Nothing Then
            Try
                SetTransparency.ResetSurfaceTransparent(m_objTShapePart.instanceshape)
            Catch ex As Exception
            End Try
        End If

        m_bOnEdit = False
        m_objAssElements = Nothing
        m_cIZAssElements = Nothing

        If m_objPage IsNot Nothing Then m_objPage.update()
    End Sub

    ''' <summary>
    ''' The configuration at index i (Nothing outside the list), as the dialogs read it.
    ''' </summary>
    Public ReadOnly Property Item(ByVal i As Integer) As HWConfiguration
        Get
            Return Configuration(i)
        End Get
    End Property

#End Region

#Region "Update"

    ''' <summary>
    ''' The hardware assemblies linked to the part (number variables 2000 to 2099 of the part),
    ''' found among the part's siblings.
    ''' </summary>
    Private Function GetHWAssembliesOfPart(ByVal objTShapePart As Object) As ArrayList
        Dim cList As New ArrayList
        Dim objShape As Object = objTShapePart.InstanceShape
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then Return cList

        Dim objVariable As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        For n As Integer = 0 To 99
            Dim lID As Long = objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2000 + n).value
            If lID = 0 Then Exit For
            If lID > 0 Then
                Dim objHWAss As Object = findTShapePartInAssembly(objTShapePart.Parent.ChildShapes, DordaTra.EyeShapeTypes.triGroupShape, lID)
                If objHWAss IsNot Nothing Then cList.Add(objHWAss)
            End If
        Next
        Return cList
    End Function

    ''' <summary>
    ''' Places again every hardware linked to the part, from its own configurations.
    ''' </summary>
    Private Sub UpdateHWPlacements(ByVal objTShapePart As Object)
        For Each objHWAss As Object In GetHWAssembliesOfPart(objTShapePart)
            ReloadComponent(objHWAss)
        Next
    End Sub

    ''' <summary>
    ''' Updates all the hardware of a part, counting the assemblies on the update dialog.
    ''' </summary>
    Private Sub UpdateAllJalsarioFeatures(ByVal objTShapePart As Object)
        Dim cList As ArrayList = GetHWAssembliesOfPart(objTShapePart)
        If m_cLblHWAssCount IsNot Nothing Then
            m_cLblHWAssCount.Text = CStr(Val(m_cLblHWAssCount.Text) + cList.Count)
            m_cLblHWAssCount.Refresh()
        End If
        For Each objHWAss As Object In cList
            updateProgressBar()
            ReloadComponent(objHWAss)
        Next
    End Sub

    ''' <summary>
    ''' Sets the suppressed state of the structural and cosmetic hardware of the page (index 1
    ''' suppresses, 2 shows, 0 leaves it) and their BOM state (1 in the BOM, 2 out, 0 leaves it);
    ''' with a BOM state, bCountOnlyHW lists each hardware as one item, not its parts.
    ''' </summary>
    Public Sub ApplySuppBOMState(ByVal iStructState As Integer, ByVal iCosmState As Integer, ByVal iBOMState As Integer, ByVal bCountOnlyHW As Boolean)
        If m_objPage Is Nothing Then Exit Sub
        ApplySuppBOMStateToShapes(m_objPage.shape.ChildShapes, iStructState, iCosmState, iBOMState, bCountOnlyHW)
        m_objPage.update()
    End Sub

    Private Sub ApplySuppBOMStateToShapes(ByVal pChildShapes As Object, ByVal iStructState As Integer, ByVal iCosmState As Integer, ByVal iBOMState As Integer, ByVal bCountOnlyHW As Boolean)
        For Each objTShape As Object In pChildShapes
            If objTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                If IsAssemblyHW(objTShape.InstanceShape) Then
                    Dim iState As Integer = iStructState
                    If GetTypeOfHardware(objTShape.InstanceShape) = 1 Then iState = iCosmState
                    If iState = 1 Then objTShape.InstanceShape.Suppressed = True
                    If iState = 2 Then objTShape.InstanceShape.Suppressed = False
                    If iBOMState > 0 Then
                        Dim cIZAss As IZAssembly = Utils.XFormTShapeToIZElement(objTShape)
                        cIZAss.IncludedInBOM = (iBOMState = 1)
                        cIZAss.SetExpansionStateInBOM(Not bCountOnlyHW, True)
                    End If
                Else
                    ApplySuppBOMStateToShapes(objTShape.ChildShapes, iStructState, iCosmState, iBOMState, bCountOnlyHW)
                End If
            End If
        Next
    End Sub

#End Region

#Region "Drop position"

    ''' <summary>
    ''' Builds the drop placement. A reference axis at the origin is rotated onto the hit normal at
    ''' the pick point, then the hit part's sizebox-to-parent transform is applied. Position, axis
    ''' and angle come back through the ByRef arguments.
    ''' </summary>
    Private Sub setPositionOnShape(ByVal Hook As Object, ByVal objParent As Object, ByRef cVecPos As ICVector4d, ByRef cVecRot As ICVector4d, ByRef dAngle As Double)

        Dim hitElement As Object
        hitElement = Hook.HitElement
        Dim dPickPointX As Double
        Dim dPickPointY As Double
        Dim dPickPointZ As Double
        dPickPointX = Hook.HitElement.PickPointX
        dPickPointY = Hook.HitElement.PickPointY
        dPickPointZ = Hook.HitElement.PickPointZ
        Dim cVecHitPoint As New ICVector4d
        cVecHitPoint.SetPosition(dPickPointX, dPickPointY, dPickPointZ)

        Dim cVecTempNorm As New ICVector4d
        Dim dNormx As Double
        Dim dNormy As Double
        Dim dNormz As Double
        dNormx = Hook.HitNormalX(Hook.ShapePath.Count())
        dNormy = Hook.HitNormalY(Hook.ShapePath.Count())
        dNormz = Hook.HitNormalZ(Hook.ShapePath.Count())
        Dim cVecHitNorm As New ICVector4d
        cVecHitNorm.SetPosition(dNormx, dNormy, dNormz)
        cVecHitNorm.Normalize()

        If (cVecHitNorm.X = 1 And cVecHitNorm.Y = 0 And cVecHitNorm.Z = 0) Or (cVecHitNorm.X = -1 And cVecHitNorm.Y = 0 And cVecHitNorm.Z = 0) Then
            cVecTempNorm.SetPosition(0, 0, 1)
        Else
            cVecTempNorm.SetPosition(1, 0, 0)
        End If

        Dim cVecOrg As New ICVector4d
        cVecOrg.SetPosition(0.0, 0.0, 0.0)
        Dim cResMatrix As New ICMatrix4d
        cResMatrix.SetRotationFromPtAndVecToPtAndVec(cVecOrg, cVecTempNorm, cVecHitPoint, cVecHitNorm)

        Dim objICShape As Object
        objICShape = New ICShape
        objICShape.Shape = Hook.HitElement.Part(False)

        Dim cHitShapeMatrix As ICMatrix4d
        cHitShapeMatrix = objICShape.SizeboxToParentTransform
        cResMatrix.MultiplySelfByMatrix(cHitShapeMatrix)

        Dim TxTemp As Double
        Dim TyTemp As Double
        Dim TzTemp As Double
        Dim RxTemp As Double
        Dim RyTemp As Double
        Dim RzTemp As Double
        Dim rangleTemp As Double
        cResMatrix.GetTranslation(TxTemp, TyTemp, TzTemp)
        cResMatrix.GetAxisAndAngle(RxTemp, RyTemp, RzTemp, rangleTemp)
        Dim bMatrixEqual As Boolean
        bMatrixEqual = cHitShapeMatrix.IsMatrixEqual(cResMatrix)
        Dim cNewPos As ICVector4d
        If bMatrixEqual Then
            'Puts the centre of the dragged in part on the point selected by the user
            cNewPos = cHitShapeMatrix.MultiplyByPoint(cVecHitPoint)
            cNewPos.GetPosition(TxTemp, TyTemp, TzTemp)
        End If

        If objParent Is objParent.Page.shape Then
            TransformLocalPosToGlobal(hitElement.part(False), TxTemp, TyTemp, TzTemp, RxTemp, RyTemp, RzTemp, rangleTemp)
        End If
        cVecPos.SetPosition(TxTemp, TyTemp, TzTemp)
        cVecRot.SetPosition(RxTemp, RyTemp, RzTemp)
        dAngle = rangleTemp
    End Sub

    ''' <summary>
    ''' Overwrites all seven ByRef inputs with the global result and also returns the combined
    ''' matrix. The input is treated as local to objShape and is rebuilt from axis, angle and
    ''' translation.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double) As ICMatrix4d
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim cVecRot As New ICVector4d
        Dim cRotMat As New ICMatrix4d

        cVecRot.x = drx
        cVecRot.y = dry
        cVecRot.z = drz
        cRotMat.SetRotationAboutArbitraryAxis(cVecRot, drangle)
        cRotMat.SetTranslation(dx, dy, dz)

        Dim cShape As New ICAOCommon.ICShape
        Dim icMatrix As ICAOCommon.ICMatrix4d
        cShape.Shape = objShape
        Dim objNext As Object
        objNext = objShape

        Do
            If objNext.SystemID <> 0 Then
                objNext = objSceneUtils.GetShapeParent(objNext)

                cShape.Shape = objNext
            End If
            icMatrix = cShape.SizeboxToParentTransform

            cRotMat.MultiplySelfByMatrix(icMatrix)
        Loop While objNext.SystemID <> 0
        cRotMat.GetTranslation(dx, dy, dz)
        cRotMat.GetAxisAndAngle(drx, dry, drz, drangle)
        TransformLocalPosToGlobal = cRotMat
    End Function

#End Region

End Class
