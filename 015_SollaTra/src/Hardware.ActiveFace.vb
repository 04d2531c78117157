' Places hardware on a part by building a placement transform for a chosen face next to a selected
' edge. ApplyHWConfigToNewPart reads the panel's settings, resolves the part to its tree shape and
' body, then calls the private PlaceHWOnPart once per setting. That method loads the named
' hardware data file, stores the face's rotation as axis-and-angle fields, sets the active
' transform on a vertex and hands off to the Boolean overload. SetActiveTransformOnFace rebuilds
' m_cTransform and the direction flags, and it must run after m_iSelectedEdge and m_cIZBodyEdge
' are set. SetBorderOffset and that method share the offset and the curved-edge flag.
#Region "Imports"

Imports System.Math
Imports interop

#End Region
Partial Public Class Hardware


    ''' <summary>
    ''' Returns True when the settings list is empty or every placement succeeds. A failed placement
    ''' does not stop the loop, so later settings are still placed and only the result becomes
    ''' False.
    ''' </summary>
    Public Function ApplyHWConfigToNewPart(ByVal objPart As Object, ByVal strPanelConfig As String) As Boolean
        Dim bRet As Boolean = True
        m_iVersion = VERSION
        ' An empty list skips all work, and the function still returns True.
        Dim cPanelConfigs As ArrayList = DataUtils.GetPanelConfigurationSetting(strPanelConfig)
        If (cPanelConfigs.Count > 0) Then
            ' objPart is late-bound, so the application, page and shape members are resolved at
            ' run time.
            m_objPage = objPart.application.activepage
            m_objTShapePart = Utils.XFormShapeToTreeShape(m_objPage.shape.childshapes, objPart)
            m_lIDPart = m_objTShapePart.InstanceShape.SystemID
            ' The element is taken as an IZPart and its body as an edge-oriented interface through
            ' implicit conversions, so each conversion throws at run time if the object lacks that
            ' interface.
            Dim cIZElement As ValvaVik.IZElement = Utils.XFormTShapeToIZElement(m_objTShapePart)
            Dim cIZPart As ValvaVik.IZPart = cIZElement
            m_cIZBody = cIZPart.GetBody(True)
            ' m_cIZBodyEdge stays bound to the body read here, before the loop.
            m_cIZBodyEdge = m_cIZBody
            For i As Integer = 0 To cPanelConfigs.Count - 1
                ' m_cIZBody is read again before each setting, while m_cIZBodyEdge keeps the body
                ' read before the loop.
                m_cIZBody = cIZPart.GetBody(True)
                ' ArrayList items are Object, so a non-HWConfigSetting entry fails this implicit
                ' conversion with InvalidCastException.
                Dim cHWConfig As HWConfigSetting = cPanelConfigs(i)
                If (Not PlaceHWOnPart(objPart, cHWConfig.HWConfiguration, cHWConfig.IDFace, cHWConfig.IDVertex, cHWConfig.IDDirection)) Then
                    bRet = False
                End If
            Next
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' The face and vertex IDs from the settings are 1-based. A direction of 0 is treated as 1.
    ''' Returns False without touching any transform field when the data file yields no
    ''' configurations.
    ''' </summary>
    Private Function PlaceHWOnPart(ByVal objPart As Object, ByVal strConfigName As String, ByVal iIDFace As Integer, ByVal iIDVertex As Integer, ByVal iDirection As Integer) As Boolean
        Dim bRet As Boolean = False

        ' Only 0 is replaced, and negative or other values pass through unchanged to
        ' m_iAxPlacementDir.
        If iDirection = 0 Then
            iDirection = 1
        End If
        ' Example: IDFace 1 becomes index 0, the first entry of the body's face-ID array. An ID of
        ' 0 gives -1, and the array lookup below then fails.
        m_iIdxSelectedFace = iIDFace - 1
        m_iIdxSelectedVertex = iIDVertex - 1


        Dim strLibFolder As String = Utils.GetLibraryFolder()
        ' This guarantees exactly one separator, so "Lib" and "Lib\" both become
        ' "Lib\Hardware\Data\".
        If (Not strLibFolder.EndsWith("\")) Then
            strLibFolder += "\"
        End If

        strLibFolder += "Hardware\Data\"

        ' The configuration name is appended as given, so it must carry any file extension itself.
        Dim strHWCFGFileName As String = strLibFolder & strConfigName
        ' Kept in a field, so the loaded configurations stay available after this call returns.
        m_cConfigurations = DataUtils.getHWConfigurationSetting(strHWCFGFileName)

        If (m_cConfigurations.Count > 0) Then
            ' The same body object, viewed through its face interface.
            Dim cFaceInfo1 As ValvaVik.IZBodyFace = m_cIZBody
            Dim vetFaceIds As Array = m_cIZBody.GetFaceIds

            Dim cPos As ValvaVik.ZMathPoint = Nothing
            Dim cAxis As ValvaVik.ZMathVector = Nothing
            ' cPos and cAxis are filled by reference with the selected face's midpoint and normal.
            cFaceInfo1.GetFaceMidInfo(vetFaceIds(m_iIdxSelectedFace), cPos, cAxis)

            ' The face rotation in part space is stored as axis plus angle. It is then combined
            ' with the part instance's rotation to give the global face rotation fields.
            Dim cFaceRotMatrix As ICAOCommon.ICMatrix4d = GetFaceRotationMtrx(cPos.X, cPos.Y, cPos.Z, cAxis.X, cAxis.Y, cAxis.Z)
            cFaceRotMatrix.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)

            Dim cFacePartRotMatrix As ICAOCommon.ICMatrix4d = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cFaceRotMatrix)
            cFacePartRotMatrix.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

            ' This runs with zero-based indexes after both rotation fields are set.
            ' m_iAxPlacementDir is assigned only after it.
            SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)
            m_iAxPlacementDir = iDirection
            ' The Boolean overload's result becomes this method's result.
            bRet = PlaceHWOnPart(False)
        Else
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' m_dOffset is always stored. m_dblLY is recomputed only when the placement is on a curved
    ''' edge and face index 0 is selected. A zero chord leaves m_dblLY unchanged.
    ''' </summary>
    Public Sub SetBorderOffset(ByVal dOffset As Double)
        m_dOffset = dOffset
        If (m_bPlacementOnCurvedEdge) Then

            If (m_iIdxSelectedFace = 0) Then
                Dim cPtEdgeFace2 As ICAOCommon.ICVector4d
                ' Points fetched with second argument 0 and 2 serve as the chord ends, and
                ' argument 1 as the point between them.
                Dim cPtEdgeFace1 As ICAOCommon.ICVector4d = getEdgePoint(m_iSelectedEdge, 0, 0)
                cPtEdgeFace2 = getEdgePoint(m_iSelectedEdge, 2, 0)
                Dim cPtMiddleEdge As ICAOCommon.ICVector4d = getEdgePoint(m_iSelectedEdge, 1, 0)

                Dim dCordLen As Double = Utils.GetPointDistance(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z, cPtEdgeFace2.X, cPtEdgeFace2.Y, cPtEdgeFace2.Z)

                If (dCordLen = 0) Then
                    Exit Sub
                End If

                Dim dNode As Double = Utils.GetPointDistance(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z, cPtMiddleEdge.X, cPtMiddleEdge.Y, cPtMiddleEdge.Z)
                ' This is the height of the middle point over the chord: sqrt(m² − (c/2)²).
                ' Example: chord 10 and middle distance 7.071 give sqrt(50 − 25) = 5, so dLNum =
                ' 0.5.
                Dim dHElem As Double = Sqrt(dNode * dNode - dCordLen / 2 * dCordLen / 2)
                Dim dLNum As Double = dHElem / dCordLen
                m_dblLY = calcLenOfArcWithOffset(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z, cPtEdgeFace2.X, cPtEdgeFace2.Y, cPtEdgeFace2.Z, dLNum, dOffset)
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Nothing is reloaded until the assembly elements have been set.
    ''' </summary>
    Public Sub ReloadHWAttibutes()
        If (Not m_cIZAssElements Is Nothing) Then
            GetAttributesFromHWAssembly(m_cIZAssElements)
        End If
    End Sub

    ''' <summary>
    ''' idxFace indexes the faces adjacent to m_iSelectedEdge. An out-of-range index returns False
    ''' and changes no state. The result is set True before the edge type is tested, and only a
    ''' zero-length chord on a curved edge turns it back to False.
    ''' </summary>
    Public Function SetActiveTransformOnFace(ByVal idxFace As Integer) As Boolean
        Dim cPos As ValvaVik.ZMathPoint = Nothing
        Dim cAxis As ValvaVik.ZMathVector = Nothing
        Dim cFaceInfo1 As ValvaVik.IZBodyFace = m_cIZBody

        Dim dx0 As Double, dy0 As Double, dz0 As Double, da1 As Double
        Dim vetFaceIds As Object = Nothing
        ' vetFaceIds is filled by reference, and UBound below reads its upper bound.
        m_cIZBodyEdge.GetEdgeFaceIds(m_iSelectedEdge, vetFaceIds)

        If (Not (idxFace < 0 Or idxFace > UBound(vetFaceIds))) Then
            m_iIdxSelectedFace = idxFace
            m_lSelectedFace = vetFaceIds(idxFace)
            SetActiveTransformOnFace = True

            ' The edge's curve type comes from the default indexer of m_cIZBodyEdge. Arcs, fillets
            ' and circles take the curved branch, and any other type takes the flat branch.
            If (m_cIZBodyEdge(m_iSelectedEdge) = ValvaVik.eZCurve3DType.Z_CURVE3D_ARC Or m_cIZBodyEdge(m_iSelectedEdge) = ValvaVik.eZCurve3DType.Z_CURVE3D_FILLET Or m_cIZBodyEdge(m_iSelectedEdge) = ValvaVik.eZCurve3DType.Z_CURVE3D_CIRCLE) Then
                Dim cAxisVec3 As New ICAOCommon.ICVector4d
                Dim dRotX1 As Double
                Dim dRotY1 As Double
                Dim dRotZ1 As Double
                Dim dRotDegAngle1 As Double

                ' cAxisVec3 holds the part's rotation axis. It is reread below to undo the part
                ' rotation on test axes.
                Call Utils.GetShapeRotation(m_objTShapePart.instanceshape, dRotX1, dRotY1, dRotZ1, dRotDegAngle1)
                cAxisVec3.SetPosition(dRotX1, dRotY1, dRotZ1)

                ' This must precede SetBorderOffset below, because that method recomputes m_dblLY
                ' only while this flag is True.
                m_bPlacementOnCurvedEdge = True

                m_dblLY = getEdgeLength()
                m_dblLX = 0
                If (m_iIdxSelectedFace = 0) Then
                    If (m_dOffset <> 0) Then
                        SetBorderOffset(m_dOffset)
                    End If

                End If


                Dim cPtEdgeFace2 As ICAOCommon.ICVector4d
                Dim cPtEdgeFace1 As ICAOCommon.ICVector4d = getEdgePoint(m_iSelectedEdge, 0, 0)
                cPtEdgeFace2 = getEdgePoint(m_iSelectedEdge, 2, 0)
                Dim cPtMiddleEdge As ICAOCommon.ICVector4d = getEdgePoint(m_iSelectedEdge, 1, 0)
                Dim cNormalVecPlane As ICAOCommon.ICVector4d
                ' Normal of the plane through the edge's end, middle and far points.
                cNormalVecPlane = Utils.GetPlaneNormal(cPtEdgeFace1, cPtMiddleEdge, cPtEdgeFace2)
                Dim cClampNormalVec As New ICAOCommon.ICVector4d
                cClampNormalVec.SetPosition(0, 0, -1)

                Dim dAngleAx As Double = cClampNormalVec.AngleBetween(cNormalVecPlane)
                Dim cAxisMat As New ICAOCommon.ICMatrix4d
                Dim cAxisVH As New ICAOCommon.ICVector4d
                Dim dHWAngle As Double
                cAxisMat.SetRotationFromPtAndVecToPtAndVec(cPtEdgeFace1, cClampNormalVec, cPtEdgeFace1, cNormalVecPlane)
                cAxisMat.GetVectorAxisAndAngle(cAxisVH, dHWAngle)

                Dim vecToTest As New ICAOCommon.ICVector4d
                ' If the first adjacent face's normal is not colinear with the arc plane normal,
                ' the chord ends are swapped, so the start point becomes the point fetched with
                ' argument 2.
                cFaceInfo1.GetFaceMidInfo(vetFaceIds(0), cPos, cAxis)
                vecToTest.SetPosition(cAxis.X, cAxis.Y, cAxis.Z)
                If (vecToTest.GetColinearStatus(cNormalVecPlane) = ICAOCommon.ICVector4d.ICColinearStatus.kNotColinear) Then
                    cPtEdgeFace1 = getEdgePoint(m_iSelectedEdge, 2, 0)
                    cPtEdgeFace2 = getEdgePoint(m_iSelectedEdge, 0, 0)
                    cPtMiddleEdge = getEdgePoint(m_iSelectedEdge, 1, 0)
                End If

                Dim vecFaceCheck As New ICAOCommon.ICVector4d
                Dim i As Integer

                ' Finds the first adjacent face whose normal is colinear with the plane normal in
                ' either direction. cPos and cAxis keep that face's values, or the last face's
                ' values if none matches.
                For i = 0 To UBound(vetFaceIds)
                    cFaceInfo1.GetFaceMidInfo(vetFaceIds(i), cPos, cAxis)
                    vecFaceCheck.SetPosition(cAxis.X, cAxis.Y, cAxis.Z)
                    If (cNormalVecPlane.GetColinearStatus(vecFaceCheck) = ICAOCommon.ICVector4d.ICColinearStatus.kPositiveColinear Or cNormalVecPlane.GetColinearStatus(vecFaceCheck) = ICAOCommon.ICVector4d.ICColinearStatus.kNegativeColinear) Then
                        If (cNormalVecPlane.GetColinearStatus(vecFaceCheck) = ICAOCommon.ICVector4d.ICColinearStatus.kNegativeColinear) Then
                        End If
                        Exit For
                    Else

                    End If
                Next

                Dim cFacePlaneRotMatrix As ICAOCommon.ICMatrix4d = GetFaceRotationMtrx(cPos.X(), cPos.Y(), cPos.Z(), cAxis.X(), cAxis.Y(), cAxis.Z())
                cFacePlaneRotMatrix.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)

                ' The working transform starts at the chord start with the face rotation.
                Dim cTroughHole As New ICAOCommon.ICTransform
                cTroughHole.SetPosition(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z)
                cTroughHole.SetRotation(m_cFaceRotationVec.X, m_cFaceRotationVec.Y, m_cFaceRotationVec.Z, m_dFaceRotationAngle)

                ' Returning here leaves the selected face, the curved flag and m_dblLY already
                ' updated.
                Dim dApplyEdgeLen As Double = Utils.GetPointDistance(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z, cPtEdgeFace2.X, cPtEdgeFace2.Y, cPtEdgeFace2.Z)
                If (dApplyEdgeLen = 0) Then
                    Return False
                End If
                Dim cAxisPlaneRoV1 As New ICAOCommon.ICVector4d
                Dim cAxisVH1 As New ICAOCommon.ICVector4d
                ' Unit vector from the chord start to the chord end.
                cAxisPlaneRoV1.X = (cPtEdgeFace2.X - cPtEdgeFace1.X) / dApplyEdgeLen
                cAxisPlaneRoV1.Y = (cPtEdgeFace2.Y - cPtEdgeFace1.Y) / dApplyEdgeLen
                cAxisPlaneRoV1.Z = (cPtEdgeFace2.Z - cPtEdgeFace1.Z) / dApplyEdgeLen
                cAxisVH1 = cTroughHole.AxisVector(2)

                ' AngleBetween gives no sign. The trial rotation on a copy checks whether the
                ' positive angle aligns the axis with the chord, and a rounded non-zero residue
                ' flips the sign. A non-zero Double counts as True in the If.
                Dim dAngleToRotate As Double = cAxisVH1.AngleBetween(cAxisPlaneRoV1)

                If (dAngleToRotate) Then

                    Dim dObject As Object = New ICAOCommon.ICTransform
                    dObject.InheritTransform(cTroughHole)
                    dObject.RotateAboutLocalAxis(DordaTra.EyePositionAndAnchorComponentVariables.triZ, dAngleToRotate)
                    cAxisVH1 = dObject.AxisVector(DordaTra.EyePositionAndAnchorComponentVariables.triY)
                    If (Math.Round(cAxisVH1.AngleBetween(cAxisPlaneRoV1), 3) <> 0) Then
                        dAngleToRotate = -dAngleToRotate

                    End If
                    cTroughHole.RotateAboutLocalAxis(3, dAngleToRotate)
                    cTroughHole.GetRotation(m_cFaceRotationVec.X, m_cFaceRotationVec.Y, m_cFaceRotationVec.Z, m_dFaceRotationAngle)

                    cAxisVH1 = cTroughHole.AxisVector(2)

                End If


                ' If the aligned axis ends up pointing the same way as the chord, the transform is
                ' turned 180 degrees about local axis 3 and the rotation fields are reread.
                If (cAxisPlaneRoV1.GetColinearStatus(cAxisVH1) = ICAOCommon.ICVector4d.ICColinearStatus.kPositiveColinear) Then
                    'aus per fare girare cleat senza sapere effettivamente che asse passa dentro il cleat.... bho!!
                    cTroughHole.RotateAboutLocalAxis(3, 180)
                    cTroughHole.GetRotation(m_cFaceRotationVec.X, m_cFaceRotationVec.Y, m_cFaceRotationVec.Z, m_dFaceRotationAngle)

                End If

                Dim dLenCorsa As Double
                Dim dLenMaggApplic As Double
                Dim dHOffset As Double
                Dim dLNum As Double

                dLenMaggApplic = Utils.GetPointDistance(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z, cPtEdgeFace2.X, cPtEdgeFace2.Y, cPtEdgeFace2.Z)
                dLenCorsa = Utils.GetPointDistance(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z, cPtMiddleEdge.X, cPtMiddleEdge.Y, cPtMiddleEdge.Z)
                ' With the middle point at the arc's midpoint, this is the sagitta s. The radius
                ' follows as R = c·(L² + 0.25)/(2L) with L = s/c. Example: c = 10 and s = 5 give L
                ' = 0.5 and R = 10·0.5/1 = 5.
                dHOffset = Sqrt(dLenCorsa * dLenCorsa - dLenMaggApplic / 2 * dLenMaggApplic / 2)
                dLNum = dHOffset / dLenMaggApplic
                Dim dApplyLCorsa As Double
                dApplyLCorsa = Sqrt(dLNum * dLNum + 0.25)
                Dim dRadiusCalc As Double
                dRadiusCalc = Abs(dLenMaggApplic * (dApplyLCorsa * dApplyLCorsa) / (dLNum * 2))
                Dim iAdjSegno As Integer = 1

                Dim x As Double, y As Double, z As Double

                cTroughHole.GetPosition(x, y, z)


                Dim dAngleDeg As Double
                ' This is the angle in degrees that subtends an arc length of 10 at radius R. For
                ' R = 5, 1800/(5π) ≈ 114.6.
                dAngleDeg = 1800 / (PI * dRadiusCalc)

                Dim dOrigY As Double = Abs(dRadiusCalc * Cos(dAngleDeg * PI / 180) - cPtEdgeFace1.Y)

                Dim dNewX As Double = dRadiusCalc * Sin(dAngleDeg * PI / 180)
                Dim dNewX1 As Double = -dRadiusCalc * Sin(dAngleDeg * PI / 180)
                Dim cTroughHole1 As New ICAOCommon.ICTransform
                Dim x1 As Double, y1 As Double, z1 As Double
                Dim x2 As Double, y2 As Double, z2 As Double
                Dim dDistShiftedP1 As Double
                Dim dDistShiftedP2 As Double

                ' Two trial shifts, to +x and −x, are made from the chord start. If the +x point
                ' lies farther from the middle point, iAdjSegno becomes −1, choosing the side on
                ' which the arc bulges.
                cTroughHole1.InheritTransform(cTroughHole)
                cTroughHole1.ShiftLocal(dNewX, dOrigY, 0)
                cTroughHole1.GetPosition(x1, y1, z1)
                cTroughHole1.InheritTransform(cTroughHole)
                cTroughHole1.ShiftLocal(dNewX1, dOrigY, 0)
                cTroughHole1.GetPosition(x2, y2, z2)
                dDistShiftedP1 = Utils.GetPointDistance(cPtMiddleEdge.X, cPtMiddleEdge.Y, cPtMiddleEdge.Z, x1, y1, z1)
                dDistShiftedP2 = Utils.GetPointDistance(cPtMiddleEdge.X, cPtMiddleEdge.Y, cPtMiddleEdge.Z, x2, y2, z2)

                If (dDistShiftedP1 > dDistShiftedP2) Then
                    iAdjSegno = -1
                End If

                cTroughHole.GetRotation(dx0, dy0, dz0, da1)


                Dim cTransLocalView As New ICAOCommon.ICVector4d
                Dim cTransLocal1 As New ICAOCommon.ICVector4d


                ' In local axes this moves half the chord along Y and sign·(s − R) along X. For
                ' the semicircle example, s = R = 5 gives an X shift of 0 and a Y shift of 5,
                ' which is the chord midpoint and that circle's centre.
                cTransLocalView.SetPosition(dHOffset * iAdjSegno, dLenMaggApplic / 2, 0)

                Dim dTransfLX As Double = cTransLocalView.X - (dRadiusCalc * iAdjSegno)
                Dim dTransfLY As Double = cTransLocalView.Y
                Dim cTroughHole1DU As New ICAOCommon.ICTransform

                cTroughHole1DU.InheritTransform(cTroughHole)
                cTroughHole1DU.ShiftLocal(dTransfLX, dTransfLY, 0)


                cTroughHole1DU.GetPosition(cTransLocal1.X, cTransLocal1.Y, cTransLocal1.Z)

                cTroughHole1DU.GetRotation(dx0, dy0, dz0, da1)

                ' The face matrix is rebuilt from the chord-aligned axis and angle, then made
                ' global with the part instance's rotation.
                cFacePlaneRotMatrix.Zero()
                cFacePlaneRotMatrix.SetRotationAboutArbitraryAxis(m_cFaceRotationVec, m_dFaceRotationAngle, False)

                Dim cFacePartRotMatrix As ICAOCommon.ICMatrix4d = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cFacePlaneRotMatrix)
                cFacePartRotMatrix.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)


                ' m_cTransform is replaced, so any earlier placement transform is discarded.
                m_cTransform = Nothing
                m_cTransform = New ICAOCommon.ICTransform
                m_cTransform.SetPosition(cTransLocal1.X, cTransLocal1.Y, cTransLocal1.Z)
                m_cTransform.SetRotation(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)

                Dim cAxisRotPhCalc As New ICAOCommon.ICVector4d
                Dim cAxisRotPhCalc1 As New ICAOCommon.ICVector4d

                dApplyEdgeLen = Utils.GetPointDistance(cTransLocal1.X, cTransLocal1.Y, cTransLocal1.Z, cPtEdgeFace2.X, cPtEdgeFace2.Y, cPtEdgeFace2.Z)
                cAxisRotPhCalc.X = (cPtEdgeFace2.X - cTransLocal1.X) / dApplyEdgeLen
                cAxisRotPhCalc.Y = (cPtEdgeFace2.Y - cTransLocal1.Y) / dApplyEdgeLen
                cAxisRotPhCalc.Z = (cPtEdgeFace2.Z - cTransLocal1.Z) / dApplyEdgeLen

                ' Unit vector from the placement point toward the chord start. It is used as the
                ' target direction for local axis 2 below.
                dApplyEdgeLen = Utils.GetPointDistance(cTransLocal1.X, cTransLocal1.Y, cTransLocal1.Z, cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z)
                cAxisRotPhCalc1.X = (cPtEdgeFace1.X - cTransLocal1.X) / dApplyEdgeLen
                cAxisRotPhCalc1.Y = (cPtEdgeFace1.Y - cTransLocal1.Y) / dApplyEdgeLen
                cAxisRotPhCalc1.Z = (cPtEdgeFace1.Z - cTransLocal1.Z) / dApplyEdgeLen


                ' The part's rotation is undone on the test axis so that it is compared with the
                ' direction vectors in the same frame. The same signed trial rotation as above
                ' then aligns axis 2 with the chord start.
                cAxisVH1 = m_cTransform.AxisVector(2)

                Call Utils.GetShapeRotation(m_objTShapePart.instanceshape, dRotX1, dRotY1, dRotZ1, dRotDegAngle1)
                cAxisVec3.SetPosition(dRotX1, dRotY1, dRotZ1)
                cAxisVH1.RotateAboutArbitraryAxis(cAxisVec3, -dRotDegAngle1)

                dAngleToRotate = cAxisVH1.AngleBetween(cAxisRotPhCalc1)

                If (dAngleToRotate) Then
                    Dim dObject As New ICAOCommon.ICTransform

                    dObject.InheritTransform(m_cTransform)
                    dObject.RotateAboutLocalAxis(3, dAngleToRotate)
                    cAxisVH1 = dObject.AxisVector(2)
                    cAxisVH1.RotateAboutArbitraryAxis(cAxisVec3, -dRotDegAngle1)
                    If (Math.Round(cAxisVH1.AngleBetween(cAxisRotPhCalc1), 3) <> 0) Then
                        dAngleToRotate = -dAngleToRotate

                    End If

                    m_cTransform.RotateAboutLocalAxis(3, dAngleToRotate)
                    cAxisVH1 = m_cTransform.AxisVector(2)

                    m_cTransform.GetRotation(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)

                End If

                'Rotazione contraria a quella della faccia in modo tale da ripristinare i tag corretti di upside down.

                If (cAxisPlaneRoV1.GetColinearStatus(cAxisVH1) = ICAOCommon.ICVector4d.ICColinearStatus.kPositiveColinear) Then
                    'aus per fare girare cleat senza sapere effettivamente che asse passa dentro il cleat.... bho!!
                    m_cTransform.RotateAboutLocalAxis(3, 180)
                    m_cTransform.GetRotation(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)

                End If

                ' Unit vector from the placement point toward the edge's middle point.
                Dim cAxisRotEdge As New ICAOCommon.ICVector4d
                dApplyEdgeLen = Utils.GetPointDistance(cTransLocal1.X, cTransLocal1.Y, cTransLocal1.Z, cPtMiddleEdge.X, cPtMiddleEdge.Y, cPtMiddleEdge.Z)
                cAxisRotEdge.X = (cPtMiddleEdge.X - cTransLocal1.X) / dApplyEdgeLen
                cAxisRotEdge.Y = (cPtMiddleEdge.Y - cTransLocal1.Y) / dApplyEdgeLen
                cAxisRotEdge.Z = (cPtMiddleEdge.Z - cTransLocal1.Z) / dApplyEdgeLen

                Dim cAxisVH2 As New ICAOCommon.ICVector4d

                cAxisVH2 = m_cTransform.AxisVector(1)

                Call Utils.GetShapeRotation(m_objTShapePart.instanceshape, dRotX1, dRotY1, dRotZ1, dRotDegAngle1)
                cAxisVec3.SetPosition(dRotX1, dRotY1, dRotZ1)
                cAxisVH2.RotateAboutArbitraryAxis(cAxisVec3, -dRotDegAngle1)

                ' m_iXDirection becomes −1 when local axis 1, with the part rotation removed, is
                ' 90 degrees or more from the middle-point direction, or exactly positive-colinear
                ' with it. Otherwise it stays 1.
                m_iXDirection = 1

                dAngleToRotate = cAxisVH2.AngleBetween(cAxisRotEdge)

                If (dAngleToRotate >= 90) Then
                    m_iXDirection = -1
                End If

                If (cAxisVH2.GetColinearStatus(cAxisRotEdge) = ICAOCommon.ICVector4d.ICColinearStatus.kPositiveColinear) Then
                    m_iXDirection = -1

                End If

                m_iYHWDirectionRot = 1

                cFaceInfo1.GetFaceMidInfo(vetFaceIds(idxFace), cPos, cAxis)
                Dim cAxisRotOrNormal As New ICAOCommon.ICVector4d
                cAxisRotOrNormal.SetPosition(cAxis.X, cAxis.Y, cAxis.Z)

                ' m_iYHWDirectionRot becomes −1 when the middle-point direction is within 10
                ' degrees of opposing the selected face's normal. Example: 172 degrees gives −1,
                ' and 169 keeps 1.
                dAngleToRotate = cAxisRotEdge.AngleBetween(cAxisRotOrNormal)

                If (dAngleToRotate + 10 >= 180) Then
                    m_iYHWDirectionRot = -1
                End If

                Dim cAxisVY1 As New ICAOCommon.ICVector4d
                cAxisVY1 = m_cTransform.AxisVector(3)

                ' vecFaceCheck still holds the last normal tested in the face loop. This method
                ' only ever sets the mirrored flag to True, never back to False.
                If (vecFaceCheck.GetColinearStatus(cAxisVY1) = ICAOCommon.ICVector4d.ICColinearStatus.kPositiveColinear) Then
                    m_bTransformMirrored = True
                End If


                ' Debug.Print is compiled only into debug builds.
                Debug.Print(m_iYHWDirectionRot & "   " & m_bClockWiseOrder & "      " & m_iXDirection)


            Else
                ' Because the flag is cleared first, the SetBorderOffset call below only stores
                ' the offset, and m_dblLY stays the edge length.
                m_bPlacementOnCurvedEdge = False
                cFaceInfo1.GetFaceMidInfo(vetFaceIds(idxFace), cPos, cAxis)
                Dim cPtEdgeFace1 As ICAOCommon.ICVector4d
                ' The flat placement is anchored at the edge point fetched with argument 0.
                cPtEdgeFace1 = getEdgePoint(m_iSelectedEdge, 0, 0)

                Dim cFacePlaneRotMatrix As ICAOCommon.ICMatrix4d = GetFaceRotationMtrx(cPos.X(), cPos.Y(), cPos.Z(), cAxis.X(), cAxis.Y(), cAxis.Z())
                cFacePlaneRotMatrix.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)

                Dim cFacePartRotMatrix As ICAOCommon.ICMatrix4d = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cFacePlaneRotMatrix)
                cFacePartRotMatrix.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

                Dim dTransX As Double, dTransY As Double, dTransZ As Double
                cFacePartRotMatrix.GetTranslation(dTransX, dTransY, dTransZ)

                m_dblLY = getEdgeLength()
                m_dblLX = 0
                If (m_iIdxSelectedFace = 0) Then
                    If (m_dOffset <> 0) Then
                        SetBorderOffset(m_dOffset)
                    End If

                End If

                m_cTransform = Nothing
                m_cTransform = New ICAOCommon.ICTransform
                m_cTransform.SetPosition(cPtEdgeFace1.X, cPtEdgeFace1.Y, cPtEdgeFace1.Z)
                m_cTransform.SetRotation(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)
                ' Both calls run after m_cTransform has been replaced, so they see the new
                ' flat-edge transform.
                SetLocalOriginPosition(0, 0, 0)

                TurnZOriginRespectEdge()

            End If
        End If

    End Function


End Class
