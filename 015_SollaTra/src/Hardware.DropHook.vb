Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports inv = Microsoft.VisualBasic
Imports cmp = ICAOCommon

Partial Public Class Hardware
    'Declaration of member variables

    'Part where the hardware must be placed

    'Handle on IronCAD Body to modify AX

    'Vet. scelto per ruotare la faccia in modo da mettere 
    ' la normale della faccia coopiana a quella globale

    'Vet. scelto x ruotare la faccia con la componente in modo che
    ' la normale della faccia venga in posizione uguale alla globale

    'Array of configurations of hardware

    'Property that indicates if the Drills must be drawn on part
    '-- holder on drilling the part where the holder must be placed

    'raPart add. assel.elem for reverse the normale

    'Riguarda oggetti netti e grufi lasciati su prod. in ICad
    ' aggiungo logica per capire se i vettori sono inv. o no
    'Incrocio le var. per stabiliare correttamente come 
    'posizionare hdw.. x forare.

    'Funzioni gestione eventi su creazione dell'hardware controllata
    ' tramite tasti del mouse
    '-------------------------------------------------------------------------------

    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)
        'Aggiunta param. x multipli 
        Dim objX As String = Nothing
        Dim objY As String = Nothing
        Dim newCompCopy As Object
        Dim newInstance As interop.ValvaVik.ZMathMatrix

        m_objPage = pDragDropHook.application.activepage
        m_cIZBaseApp = pDragDropHook.page.application
        Dim bAlt As Boolean = pDragDropHook.AltPressed
        Dim bShift As Boolean = pDragDropHook.ShiftPressed

        'Creates XClass Shape associated to dropped Shape
        Dim objXClassShape As Object = Utils.XFormShapeToTreeShape(m_objPage, objShape)

        'Xform dal XClass al TShape del componente aggiunto
        'al doc (che può essere p.es. un sw, props.. ecc ..)
        Dim cIZAssElm As interop.ValvaVik.IZElement = _
        Utils.XFormTShapeToIZElement(objXClassShape)

        If GetAttributesFromHWAssembly(cIZAssElm) Then

            Dim iTmpSelVertex As Integer = m_iSelectedVertex
            Dim iTmpIdxSelVertex As Integer = m_iIdxSelectedVertex

            ' Captured before InitPlacement, which can change m_bNormalReversed. The two branches
            ' below run only when that state flipped during placement; no change leaves every
            ' anchor rotation untouched.
            Dim bNormalOrigRev As Boolean = m_bNormalReversed

            If pDragDropHook.HitElementType = _
            DordaTra.EyeHitElementTypes.triElementHitTypeFace Then
                If InitPlacement(pDragDropHook, True) Then

                    objX = Utils.GetShapeParamExpression_X(objShape)
                    objY = Utils.GetShapeParamExpression_Y(objShape)


                    '2023 12 06 goccia si trova ruotato di 180 su due
                    ' assi generando un errore di forature che non prendono
                    ' la profondità in modo corretto.
                    If bNormalOrigRev And Not m_bNormalReversed Then


                        ' Group components and their shapes are 1-based COM collections, so the
                        ' loop runs from 1 to Count.
                        Dim objComponent As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
                        Dim objAllShapes As Object = objComponent.Shapes
                        If objAllShapes.Count > 0 Then
                            For inum As Integer = 1 To objAllShapes.Count
                                Dim spht_object As Object = objAllShapes.item(inum)
                                Dim antrot_x As Double
                                Dim antrot_y As Double
                                Dim antrot_z As Double
                                Dim antrot_ang As Double
                                Utils.GetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)
                                Dim antrot_vec4d As New cmp.ICVector4d
                                Dim antrot_mtx As New cmp.ICMatrix4d
                                antrot_vec4d.SetPosition(antrot_x, antrot_y, antrot_z)
                                antrot_mtx.SetRotationAboutArbitraryAxis(antrot_vec4d, antrot_ang, False)
                                antrot_mtx.SetRotation(1, 180, True)
                                antrot_mtx.SetRotation(3, 180, True)
                                antrot_mtx.GetAxisAndAngle(antrot_x, antrot_y, antrot_z, antrot_ang)
                                Utils.SetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)
                            Next
                        End If


                    ElseIf Not bNormalOrigRev And m_bNormalReversed Then


                        Dim objComponent As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
                        Dim objAllShapes As Object = objComponent.Shapes
                        If objAllShapes.Count > 0 Then
                            For inum As Integer = 1 To objAllShapes.Count
                                Dim spht_object As Object = objAllShapes.item(inum)
                                Dim antrot_x As Double
                                Dim antrot_y As Double
                                Dim antrot_z As Double
                                Dim antrot_ang As Double
                                Utils.GetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)
                                Dim antrot_vec4d As New cmp.ICVector4d
                                Dim antrot_mtx As New cmp.ICMatrix4d
                                antrot_vec4d.SetPosition(antrot_x, antrot_y, antrot_z)
                                antrot_mtx.SetRotationAboutArbitraryAxis(antrot_vec4d, antrot_ang, False)
                                antrot_mtx.SetRotation(3, 180, True)
                                antrot_mtx.SetRotation(1, 180, True)
                                antrot_mtx.GetAxisAndAngle(antrot_x, antrot_y, antrot_z, antrot_ang)
                                Utils.SetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)
                            Next
                        End If

                    End If


                    Dim objTShapeParent As Object = m_objTShapePart.parent
                    Dim TshapeParentAsm As interop.ValvaVik.IZAssembly
                    TshapeParentAsm = _
                    Utils.XFormTShapeToIZElement(objTShapeParent)


                    Dim objInsShapeOfParent As Object = Nothing
                    Try
                        ' Backs up the part's grandparent instance shape. If that lookup throws,
                        ' for example because the part has no grandparent, the part's own instance
                        ' shape is used instead.
                        objInsShapeOfParent = m_objTShapePart.parent.parent.instanceshape
                    Catch ex As Exception
                        objInsShapeOfParent = m_objTShapePart.instanceshape

                    End Try

                    ' These parameters stay changed until RestoreParams near the end of this
                    ' block, so both calls must use the same shape.
                    Dim BkParams As New BackupParams(objInsShapeOfParent)
                    BkParams.SetColSetParamOnPart(Nothing)

                    ' Both members must point to the new element before AddChild and the calls
                    ' after it, because those calls read the members rather than taking arguments.
                    m_objAssElements = objXClassShape.instanceshape
                    m_cIZAssElements = cIZAssElm

                    ' The hardware is added under the part's parent assembly, as a sibling of the
                    ' part.
                    TshapeParentAsm.AddChild(cIZAssElm)

                    SetAttributesToPart()

                    SetIDOfAssociatedPart(m_lIDPart)

                    GetConfigurationsFromHWAssembly(m_cIZAssElements)

                    Dim iAxPlacementDirTmp As Integer = _
                    GetAXDirectionFromHWAssembly(m_cIZAssElements)

                    ' When the assembly's AX direction differs from the stored one, X and Y trade
                    ' places. Local 10, 25 becomes 25, 10, and the dropped shape's X expression is
                    ' written to Y and the Y expression to X. Empty expressions are never written.
                    If iAxPlacementDirTmp <> m_iAxPlacementDir Then
                        'Cambiato senso inserimento del componente
                        Dim dTmp As Double = m_dblLocalX
                        m_dblLocalX = m_dblLocalY
                        m_dblLocalY = dTmp

                        If objX <> "" Then
                            SetParamExpression_Y(objX)
                        End If

                        If objY <> "" Then
                            SetParamExpression_X(objY)
                        End If

                    Else
                        If objX <> "" Then
                            SetParamExpression_X(objX)
                        End If

                        If objY <> "" Then
                            SetParamExpression_Y(objY)
                        End If

                    End If


                    ' The origin must be set before SetHWAssemblyPosition, which places the
                    ' assembly from it.
                    SetLocalOriginPosition(m_dblLocalX, m_dblLocalY, m_dblLocalZ)

                    'Place the hdw. to the right place
                    SetHWAssemblyPosition()


                    'Se solo il traliccio è ribaltato, il goccia verrà inserito
                    ' inverso
                    Dim bParentMirrored As Object = Utils.AreThereParentMirrored(m_objTShapePart.parent)
                    Dim oShapeOnHW As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
                    oShapeOnHW.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).value = bParentMirrored


                    ' Shift decides whether drills are cut. PlaceHWOnPart reads this member, and
                    ' so does DropOnOppositeSide through the copy.
                    m_bApplyDrills = bShift

                    'Place the hdw. on part and drill the part (m_bApplyDrills is a global var.)
                    PlaceHWOnPart(True)


                    ' Alt adds a copy on the opposite side, but only when the opposite side is
                    ' enabled. Only the first of the copies created is used.
                    If bAlt Then
                        'Creates the mirror hdw on opposite side
                        If m_bOppositeSideEnabled Then

                            Dim cIZDroppedElm As interop.ValvaVik.IZSceneElement
                            cIZDroppedElm = CType(cIZAssElm, interop.ValvaVik.IZSceneElement)
                            newInstance = New interop.ValvaVik.ZMathMatrix
                            newCompCopy = cIZDroppedElm.CreateCopies(1, newInstance)
                            DropOnOppositeSide(newCompCopy(0))

                        End If
                    End If

                    'Reset operations (opposite of the InitPlacement fn.)
                    BkParams.RestoreParams(objInsShapeOfParent)

                    ' Clears the selection and redraws once placement and restore are done.
                    Dim cIZSD As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
                    Dim cIZSM As interop.ValvaVik.IZSelectionMgr = cIZSD.SelectionMgr
                    cIZSM.RemoveAllFromSelection()

                    cIZSD.Redraw()

                End If

            Else
                ' The drop did not land on a face, so the dropped shape is removed.
                Dim cUtil As New cmp.SceneUtils
                cUtil.DeleteShape(objShape)
            End If
        Else
            ' Attributes could not be read from the dropped assembly, so the dropped shape is
            ' removed.
            Dim cUtil As New cmp.SceneUtils
            cUtil.DeleteShape(objShape)
        End If

    End Sub

    ''' <summary>
    ''' Places a copy of the dropped hardware on the opposite face. This overwrites the selected
    ''' face, vertex and assembly members, so afterwards they describe the copy, not the first drop.
    ''' </summary>
    Private Sub DropOnOppositeSide(ByVal cIZDroppedElm As interop.ValvaVik.IZElement)
        m_iIdxSelectedFace = m_iOppositeFace
        m_iIdxSelectedVertex = m_iOppositeVertex
        m_cIZAssElements = cIZDroppedElm

        Dim objXClassShape As Object = Utils.XformIZElementToTShape(m_objPage, m_cIZAssElements)

        'objXClassShape è un XclassShape instn. xché l'input è
        ' IZElement (..fn. di drop.)
        m_objAssElements = objXClassShape.instanceshape

        ' Captured before SetActiveTransformOnVertex so the comparison below can detect a change
        ' in the reversed state.
        Dim bNormalOrigRev As Boolean = m_bNormalReversed 'ADD 09/01/06

        'Set drills suppressed. on TShape and assembly
        SetFeaturesSuppressedState(True)


        ' Expressions are read from the copy before repositioning and written back after the
        ' configurations change.
        Dim objX As String = GetParamExpression_X()
        Dim objY As String = GetParamExpression_Y()

        'Get the body (TAG of assembly must be updated. to obtain the
        ' assembly object .etc. .etc.)
        Dim pTmpXClsShape As Object = m_objTShapePart.InstanceShape
        Dim pTmpIZElement As interop.ValvaVik.IZElement = Utils.XformShapeToIZElement(pTmpXClsShape)
        Dim cIZPart As interop.ValvaVik.IZPart = CType(pTmpIZElement, interop.ValvaVik.IZPart)
        m_cIZBody = cIZPart.GetBody(True)

        Dim cIZPtBdyFace As interop.ValvaVik.IZBodyFace
        cIZPtBdyFace = CType(m_cIZBody, interop.ValvaVik.IZBodyFace)
        Dim ICIDs As Object = m_cIZBody.GetFaceIds()

        Dim cPointOnFace As interop.ValvaVik.ZMathPoint = Nothing
        Dim cNormOnFace As interop.ValvaVik.ZMathVector = Nothing

        ' m_iOppositeFace must be a valid index into the face ID array returned by GetFaceIds.
        cIZPtBdyFace.GetFaceMidInfo(ICIDs(m_iOppositeFace), _
        cPointOnFace, cNormOnFace)

        Dim cRotOnFaceMtx As cmp.ICMatrix4d
        ' The rotation is built from the opposite face's midpoint and normal, then combined with
        ' the part's transform. Both results are stored as axis and angle for the placement calls
        ' that follow.
        cRotOnFaceMtx = GetFaceRotationMtrx(cPointOnFace.X, cPointOnFace.Y, _
        cPointOnFace.Z, cNormOnFace.X, cNormOnFace.Y, cNormOnFace.Z)

        cRotOnFaceMtx.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)

        Dim cNewFacePartRotMtx As cmp.ICMatrix4d
        cNewFacePartRotMtx = _
        GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cRotOnFaceMtx)

        cNewFacePartRotMtx.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

        ' No direction arrow is shown for the copy.
        m_bDisplayArrow = False

        'Converted from VB6 - old call, to set verte position
        SetActiveTransformOnVertex(m_iOppositeVertex, m_iOppositeFace)


        'ADD 09/01/06
        If bNormalOrigRev And Not m_bNormalReversed Then

            Dim objComponent As Object = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
            Dim objAllShapes As Object = objComponent.Shapes
            If objAllShapes.Count > 0 Then
                For inum As Integer = 1 To objAllShapes.Count
                    Dim spht_object As Object = objAllShapes.item(inum)

                    Dim antrot_x As Double
                    Dim antrot_y As Double
                    Dim antrot_z As Double
                    Dim antrot_ang As Double
                    Utils.GetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)
                    Dim antrot_vec4d As New cmp.ICVector4d
                    Dim antrot_mtx As New cmp.ICMatrix4d
                    antrot_vec4d.SetPosition(antrot_x, antrot_y, antrot_z)
                    antrot_mtx.SetRotationAboutArbitraryAxis(antrot_vec4d, antrot_ang, False)
                    antrot_mtx.SetRotation(1, 180, True)
                    antrot_mtx.SetRotation(3, 180, True)
                    antrot_mtx.GetAxisAndAngle(antrot_x, antrot_y, antrot_z, antrot_ang)

                    Utils.SetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)

                Next
            End If


        ElseIf Not bNormalOrigRev And m_bNormalReversed Then

            Dim objComponent As Object = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
            Dim objAllShapes As Object = objComponent.Shapes
            If objAllShapes.Count > 0 Then
                For inum As Integer = 1 To objAllShapes.Count
                    Dim spht_object As Object = objAllShapes.item(inum)

                    Dim antrot_x As Double
                    Dim antrot_y As Double
                    Dim antrot_z As Double
                    Dim antrot_ang As Double
                    Utils.GetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)
                    Dim antrot_vec4d As New cmp.ICVector4d
                    Dim antrot_mtx As New cmp.ICMatrix4d
                    antrot_vec4d.SetPosition(antrot_x, antrot_y, antrot_z)
                    antrot_mtx.SetRotationAboutArbitraryAxis(antrot_vec4d, antrot_ang, False)
                    antrot_mtx.SetRotation(3, 180, True)
                    antrot_mtx.SetRotation(1, 180, True)
                    antrot_mtx.GetAxisAndAngle(antrot_x, antrot_y, antrot_z, antrot_ang)

                    Utils.SetShapeAnchorRotation(spht_object, antrot_x, antrot_y, antrot_z, antrot_ang)

                Next
            End If

        End If

        Dim coGlobConfigurationsTmp As New ArrayList
        coGlobConfigurationsTmp = m_cConfigurations.Clone()

        'Sets the new rotation vector on configs.
        Dim cHWConfig As HWConfiguration = CType(m_cConfigurations.Item(0), HWConfiguration)

        'Converte' l'asse e l'angolo di rot. della 1° congif. nel
        ' corretto rot. a seconda della faccia sulla quale si sta
        ' effettuando l'insert.
        Dim cICMtxDummy As New cmp.ICMatrix4d
        Dim cICVecDummy As New cmp.ICVector4d
        Dim dDummyAng As Double

        ' The first configuration's axis and angle go through a matrix and back, and that single
        ' result is then set on every configuration.
        cICVecDummy.SetPosition(cHWConfig.RotationX, cHWConfig.RotationY, cHWConfig.RotationZ)
        cICMtxDummy.SetRotationAboutArbitraryAxis(cICVecDummy, cHWConfig.AngleRotation, False)


        cICMtxDummy.GetVectorAxisAndAngle(cICVecDummy, dDummyAng)

        For i As Integer = 0 To m_cConfigurations.Count - 1
            cHWConfig = CType(m_cConfigurations.Item(i), HWConfiguration)
            cHWConfig.SetRotation(cICVecDummy.X, cICVecDummy.Y, cICVecDummy.Z, dDummyAng)
        Next

        'Recupera param. oper. XDE caso tracciati dinamic.
        ' agendo una copia. (su XClassShape)
        SetParamExpression_X(objX)
        SetParamExpression_Y(objY)


        ' The flag is only ever set to True here, never cleared, so once set it stays set for the
        ' later placements.
        If m_bApplyMirror Then
            m_bMirrorTheComponent = True
        End If


        'Place the instance of hardware on opposite side
        PlaceHWComponents(0, True, m_bApplyDrills, 0)

        'Place the hdw. to the right place
        SetHWAssemblyPosition()

        'Update the tags of the new inserted hardware
        SetAttributesToHWAssembly(m_cIZAssElements)

        'Set attrib.. em. flg.
        SetAttributesToPart()

        'Set Edit.. beh.. to ass.
        SetEditBehaviorToAssembly()

        'Set drills suppressed. on TShape and assembly
        SetFeaturesSuppressedState(False)

        ' The part's instance shape is refreshed only after its features are unsuppressed.
        m_objTShapePart.instanceshape.update()


    End Sub

End Class
