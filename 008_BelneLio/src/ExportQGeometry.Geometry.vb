' Geometry helpers for ExportQGeometry: they move points and faces of a body into a working frame,
' sample profile curves and body edges into arrays of ICVector4d points in inches, combine the
' mirror flags up a shape's parent chain, and suppress or restore cut features in a part's
' history. GetTransformationMatrix reads the shared face id m_lIDFace and body m_cIZBody, and it
' writes m_cOriginPt as a side effect, so the face id must be set before it runs. Shapes are
' reached through late-bound calls. A missing component therefore raises a runtime error, which
' some methods catch and others pass on.
Imports ICAOCommon
Imports interop.ValvaVik
Imports GARDENIAPannello.GARDENIAGlobalPannello
Partial Public Class ExportQGeometry
    ''' <summary>
    ''' Returns the point in the frame of objPartDest. The translation of the destination's
    ''' PositionTransform is subtracted, and the point is then turned by the negative of that
    ''' transform's angle about its axis. For example, with a destination translation of (10, 0, 0)
    ''' and no rotation, (15, 2, 0) comes back as (5, 2, 0). The result is a new vector built from
    ''' cPoint's coordinates.
    ''' </summary>
    Private Function ConvertPointToPartCoordinates(cPoint As ICVector4d, objPartSource As Object, objPartDest As Object) As ICVector4d
        Dim cInverseMtrx As ICMatrix4d = PositionTransform(objPartSource)
        Dim cMatrix As ICMatrix4d = PositionTransform(objPartDest)
        Dim cAxis As ICVector4d = Nothing
        Dim dblAngle As Double
        Dim dblAngle2 As Double
        Dim cPoint2 As ICVector4d
        Dim dblX As Double, dblY As Double, dblZ As Double, dblA As Double, dblB As Double, dblC As Double

        cMatrix.GetVectorAxisAndAngle(cAxis, dblAngle)
        cMatrix.GetTranslation(dblX, dblY, dblZ)

        cInverseMtrx.SetRotationAboutArbitraryAxis(cAxis, -dblAngle, True)
        cInverseMtrx.MultiplySelfByMatrix(GetAnchorMtrx(objPartDest))

        ' should not be needed since rotation is before translation and those commands are relative to world orientation
        cInverseMtrx.GetAxisAndAngle(dblA, dblB, dblC, dblAngle2)

        cPoint2 = New ICVector4d
        ' The translation is undone before the rotation, which reverses the order a placement
        ' applies them in, so the rotation turns the point about the destination's origin.
        cPoint2.SetPosition(cPoint.X - dblX, cPoint.Y - dblY, cPoint.Z - dblZ)
        cPoint2.RotateAboutArbitraryAxis(cAxis, -dblAngle)

        Return cPoint2
    End Function
    ''' <summary>
    ''' Returns the face id that searchRefFace picks among the body's faces. Any exception while
    ''' reading the ids or searching also yields 0.
    ''' </summary>
    Private Function GetIdOfTopFace() As Long
        Dim lIDFace As Long = 0
        Dim objFaces As Object
        Try
            objFaces = m_cIZBody.GetFaceIds()
            lIDFace = searchRefFace(objFaces, False)
            Return lIDFace
        Catch exc As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Builds the rotation that carries the world Z axis at the origin onto the normal of face
    ''' m_lIDFace at its midpoint. It sets m_cOriginPt to the face's first bounding-box corner
    ''' mapped through that rotation. When IsTopReversedInConfiguration4 holds for the part's
    ''' instance shape, the element's global transform is rotated and returned instead, and
    ''' m_cOriginPt is reset to the origin.
    ''' </summary>
    Private Function GetTransformationMatrix(cIZElement As IZElement) As ICMatrix4d
        Dim cIZBodyFace As IZBodyFace
        Dim cIZPoint As ZMathPoint = Nothing
        Dim cIZVector As ZMathVector = Nothing
        Dim objBBox As Object
        cIZBodyFace = m_cIZBody
        ' m_lIDFace must name a face of m_cIZBody, such as the id GetIdOfTopFace returns. The
        ' midpoint and normal come back in body units.
        cIZBodyFace.GetFaceMidInfo(CInt(m_lIDFace), cIZPoint, cIZVector)
        Debug.Print("Plane Origin  " & cIZPoint.X * 1000 & "  " & cIZPoint.Y * 1000 & "  " & cIZPoint.Z * 1000)
        Debug.Print("Plane Normal  " & cIZVector.X & "   " & cIZVector.Y & "   " & cIZVector.Z)

        'search the plane of the right face and return the convert matrix
        Dim rotatinMtx As ICMatrix4d = New ICMatrix4d()
        Dim cVector1 As ICVector4d = New ICVector4d()
        Dim cVector2 As ICVector4d = New ICVector4d()
        Dim cPointSource As ICVector4d = New ICVector4d()
        Dim cPointDest As ICVector4d = New ICVector4d()
        Dim axis As ICVector4d = New ICVector4d()
        ' A normal whose components add up below zero is reversed, so opposite-facing normals give
        ' the same rotation, e.g. (0,0,-1) becomes (0,0,1); a tilted normal keeps its line.
        Dim dSign As Double = If(cIZVector.X + cIZVector.Y + cIZVector.Z < 0, -1.0, 1.0)
        cVector1.SetPosition(dSign * cIZVector.X, dSign * cIZVector.Y, dSign * cIZVector.Z)
        ' Only the point is scaled by 1000; the normal is a direction and is used as returned,
        ' after the sign flip.
        cPointSource.SetPosition(cIZPoint.X * 1000, cIZPoint.Y * 1000, cIZPoint.Z * 1000)
        cVector2.SetPosition(0, 0, 1)
        cPointDest.SetPosition(0, 0, 0)
        rotatinMtx.SetRotationFromPtAndVecToPtAndVec(cPointDest, cVector2, cPointSource, cVector1)
        Dim angle As Double = Nothing
        ' The axis and angle of this rotation are kept for the reversed-top case below, where they
        ' are applied to the global transform.
        rotatinMtx.GetVectorAxisAndAngle(axis, angle)
        Dim cIZPoint1 As ICVector4d = New ICVector4d()
        Dim cIZPoint2 As ICVector4d = New ICVector4d()

        'initialize of Origin of the Face
        m_cOriginPt = New ICVector4d()
        objBBox = cIZBodyFace.GetFaceBoundingBox(m_lIDFace)
        ' The first three bounding-box entries are taken as X, Y and Z and scaled by 1000, like
        ' the face midpoint.
        cIZPoint1.SetPosition(CDbl(objBBox(0)) * 1000, CDbl(objBBox(1)) * 1000, CDbl(objBBox(2)) * 1000)
        cIZPoint1 = rotatinMtx.MultiplyByVector(cIZPoint1)
        m_cOriginPt.SetPosition(cIZPoint1.X, cIZPoint1.Y, cIZPoint1.Z)

        If IsTopReversedInConfiguration4(m_objTShapePart.instanceshape) Then

            Dim cBodyOcc As IZSceneElement
            Dim cm As IZMathMatrix
            Dim mtxTrans As ICMatrix4d

            cBodyOcc = m_cIZElement
            cm = cBodyOcc.GetTransformToGlobal()

            mtxTrans = GetMatrix4dFromArray(cm.Data, m_objICPage)
            mtxTrans.SetRotationAboutArbitraryAxis(axis, -angle, False)
            mtxTrans.GetVectorAxisAndAngle(axis, angle)
            ' In the reversed case the origin is not taken from the bounding box but set to (0, 0,
            ' 0).
            m_cOriginPt.SetPosition(0, 0, 0)

            rotatinMtx = mtxTrans
        End If
        Return rotatinMtx
    End Function

    ''' <summary>
    ''' Returns the XOR of the mirror flags of the shape and of each ancestor reached through
    ''' Parent, so mirrored levels cancel in pairs. A mirrored shape under one mirrored parent gives
    ''' 0; under two mirrored ancestors it gives 1. The climb stops when an ancestor's tsid is 0 or
    ''' when reading Parent or tsid raises an error.
    ''' </summary>
    Private Function isTShapeMirrored(objTreeShape As Object) As Long
        Dim objAnchorShape As Object
        Dim lIsModified As Long
        Dim lID As Long
        Dim lIsMirrored As Long

        lIsModified = 0

        lIsMirrored = isShapeMirrored(objTreeShape.InstanceShape)
        lIsModified = lIsModified Xor lIsMirrored

        'verify parent offset shape
        objAnchorShape = objTreeShape

        'traverse the ancestors of objPart
        On Error Resume Next
Next_Anchor:
        ' lID is reset each round, so a failed tsid read leaves 0 and ends the climb instead of
        ' reusing the previous level's id.
        lID = 0
        objAnchorShape = objAnchorShape.Parent
        lID = objAnchorShape.tsid

        If Err.Number = 0 Then
            If lID <> 0 Then
                ' A failed read counts as not mirrored, not as the level below.
                lIsMirrored = 0
                lIsMirrored = isShapeMirrored(objAnchorShape.instanceshape)
                lIsModified = lIsModified Xor lIsMirrored
                ' Clearing here stops an error from isShapeMirrored from being taken for the end
                ' of the chain by the check below.
                Err.Clear()
            Else
                GoTo Exit_Label
            End If
        End If

        If Not (lID = 0 Or Err.Number <> 0) Then
            GoTo Next_Anchor
        End If

Exit_Label:

        On Error GoTo 0

        Return lIsModified
    End Function
    ''' <summary>
    ''' Reads the mirror variable of the shape's first position component. There is no error
    ''' handling here, so a shape without that component raises to the caller.
    ''' </summary>
    Private Function isShapeMirrored(ctShape As Object) As Long
        Dim objPosVar As Object
        Dim lMirror As Long

        'shape is total part... get position variable
        objPosVar = ctShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        lMirror = objPosVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value

        Return lMirror

    End Function

    ''' <summary>
    ''' Returns iStrokeDivisor points along curve lIDCurve, with X and Y converted from millimetres
    ''' to inches through the page and Z set to 0. With a divisor of 1 the step is infinite, but
    ''' only t = 0 is evaluated. With 0, the array is empty and the loop does not run.
    ''' </summary>
    Private Function EvaluateProfile(cIZProfile As IZProfile, lIDCurve As Integer, iStrokeDivisor As Integer) As ICVector4d()
        Dim cICUtils2 As ICAOCommon.UnitUtils = New UnitUtils
        Dim dblX As Double, dblY As Double, dblZ As Double
        Dim cIZPoint As Object = Nothing
        Dim cIZVector As Object = Nothing
        Dim cIZVector4d(iStrokeDivisor - 1) As ICVector4d

        ' Samples t = 0 to 1 in n - 1 steps, so both ends are evaluated; n = 4 gives 0, 1/3, 2/3
        ' and 1.
        Dim dblTimeInc As Double = 1 / (iStrokeDivisor - 1)
        Dim dblTime As Double = 0
        Dim i As Integer
        For i = 0 To iStrokeDivisor - 1
            'APPROXIMATION OF THE PROFILE CURVE
            cIZProfile.EvaluateCurve(lIDCurve, dblTime, cIZPoint, cIZVector)
            dblX = cICUtils2.ConvertUnits(m_objICPage, cIZPoint(0), UnitUtils.ICUnit.icuMillimeter, UnitUtils.ICUnit.icuInch)
            dblY = cICUtils2.ConvertUnits(m_objICPage, cIZPoint(1), UnitUtils.ICUnit.icuMillimeter, UnitUtils.ICUnit.icuInch)
            dblZ = 0

            dblTime = dblTime + dblTimeInc

            Dim cICVector As ICVector4d = New ICVector4d
            cICVector.SetPosition(dblX, dblY, dblZ)
            cIZVector4d(i) = cICVector

        Next
        Return cIZVector4d
    End Function
    ''' <summary>
    ''' Returns iStrokeDivisor + 1 points spread evenly over the edge's full parameter range, both
    ''' ends included, with all three axes converted from millimetres to inches. For a range of 0 to
    ''' 2 and a divisor of 4, the parameters are 0, 0.5, 1, 1.5 and 2. Any failure returns Nothing
    ''' rather than a partial array, since the result is assigned only after the loop completes.
    ''' </summary>
    Private Function EvaluateEdge(cIZBodyEdge As IZBodyEdge, lIDEdge As Integer, iStrokeDivisor As Integer) As ICVector4d()
        Dim cICVector As ICVector4d
        Dim dblX As Double, dblY As Double, dblZ As Double
        Dim cICUtils2 As ICAOCommon.UnitUtils = New UnitUtils
        Dim arrIZVector4d() As ICVector4d = Nothing

        Dim cIZEdgeCurve As IZEdgeCurve
        Dim dblStart As Double
        Dim dblEnd As Double
        Dim cIZMathPointS As IZMathPoint = Nothing
        Dim cIZMathPointE As IZMathPoint = Nothing
        Dim cIZMathVectorN As IZMathVector = Nothing
        Dim cIZMathVectorT As IZMathVector = Nothing
        Try
            cIZEdgeCurve = cIZBodyEdge.GetEdge(lIDEdge)
            cIZEdgeCurve.GetParameterRange(dblStart, dblEnd)
            Dim arrPoints(iStrokeDivisor) As ICVector4d
            Dim dblTimeInc As Double = (dblEnd - dblStart) / iStrokeDivisor
            For i = 0 To iStrokeDivisor
                cIZEdgeCurve.Evaluate(dblStart, cIZMathPointS, cIZMathVectorN, cIZMathVectorT)
                dblX = cICUtils2.ConvertUnits(m_objICPage, cIZMathPointS.X, ICAOCommon.UnitUtils.ICUnit.icuMillimeter, ICAOCommon.UnitUtils.ICUnit.icuInch)
                dblY = cICUtils2.ConvertUnits(m_objICPage, cIZMathPointS.Y, ICAOCommon.UnitUtils.ICUnit.icuMillimeter, ICAOCommon.UnitUtils.ICUnit.icuInch)
                dblZ = cICUtils2.ConvertUnits(m_objICPage, cIZMathPointS.Z, ICAOCommon.UnitUtils.ICUnit.icuMillimeter, ICAOCommon.UnitUtils.ICUnit.icuInch)
                ' dblStart itself is the moving parameter, so after the loop it no longer holds
                ' the range start.
                dblStart = dblStart + dblTimeInc

                cICVector = New ICVector4d
                cICVector.SetPosition(dblX, dblY, dblZ)
                arrPoints(i) = cICVector
            Next
            arrIZVector4d = arrPoints

        Catch ex As Exception
        End Try
        Return arrIZVector4d
    End Function
    ''' <summary>
    ''' Sets Suppressed on history sub-parts after the first, in two passes. The first pass picks
    ''' sub-parts by variable name, subtract sweeps and name fragments; the second picks them by
    ''' size. An error in the first pass propagates. An error in the second pass silently ends it,
    ''' leaving later sub-parts untouched.
    ''' </summary>
    Private Sub SetFeaturesSuppressState(objTShapePart As Object, bState As Boolean)
        Dim i As Integer
        Dim objICSubpart As Object
        Dim objComp2Sfx As Object
        Dim objCompVar As Object
        Dim bstrName As String

        ' History shape 1 is skipped here; below, its smallest size-box dimension sets the size
        ' threshold.
        For i = 2 To objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

            objICSubpart = objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(i)

            If objICSubpart.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objComp2Sfx = objICSubpart.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                bstrName = objComp2Sfx.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).value

                ' A sub-part whose first variable name starts with "Caltevia" is switched by name.
                ' Other sub-parts with a variable component are switched only if their first sweep
                ' is a subtract operation.
                If bstrName.StartsWith("Caltevia") Then
                    objICSubpart.Suppressed = bState
                Else
                    If objICSubpart.Components(DordaTra.EyeShapeComponentTypes.triSweep).Count > 0 Then
                        objCompVar = objICSubpart.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                        If objCompVar.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).value = DordaTra.EyeShapeOperationTypes.triSubtract Then
                            objICSubpart.Suppressed = bState
                        End If
                    End If
                End If
            End If

            ' These name checks run after the rules above and win when they match, in order. A
            ' name containing "okeasf" ends unsuppressed, unless it also contains "okesupp", which
            ' is tested last and sets bState.
            bstrName = objICSubpart.name
            If bstrName.ToLower.Contains("okenot") Then
                objICSubpart.Suppressed = bState
            End If
            If bstrName.ToLower.Contains("okeasf") Then
                objICSubpart.Suppressed = False
            End If
            If bstrName.ToLower.Contains("okesupp") Then
                objICSubpart.Suppressed = bState
            End If
        Next i

        Dim dblH As Double
        Dim dblW As Double
        Dim dblL As Double
        Dim dblMinDim As Double
        Try
            ' The smallest of the base shape's height, width and length is the threshold. For a
            ' 100 x 50 x 20 base, subtract extrusions with height 5 are switched, and one with
            ' height 30 is not. Only the sub-part's height is compared.
            GetSizeboxDimension(objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1), dblH, dblW, dblL)
            dblMinDim = dblH
            If dblW < dblH Then dblMinDim = dblW
            If dblL < dblMinDim Then dblMinDim = dblL


            For i = 2 To objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                objICSubpart = objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(i)
                If objICSubpart.Type = DordaTra.EyeShapeTypes.triExtrudeShape Then
                    'to reduce the number of query only for "simple component"

                    If objICSubpart.Components(DordaTra.EyeShapeComponentTypes.triSweep).Count > 0 Then
                        objCompVar = objICSubpart.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                        If objCompVar.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).value = DordaTra.EyeShapeOperationTypes.triSubtract Then

                            GetSizeboxDimension(objICSubpart, dblH, dblW, dblL)
                            If dblH < dblMinDim Then
                                objICSubpart.Suppressed = bState
                            End If
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception

        End Try

        If bState Then
            Call objTShapePart.InstanceShape.Page.Update()
        Else
            Call objTShapePart.InstanceShape.Page.Updatedisplay()
        End If

    End Sub
    ''' <summary>
    ''' Reads height, width and length from the shape's first size-box component into the ByRef
    ''' arguments. A shape without one raises to the caller.
    ''' </summary>
    Private Sub GetSizeboxDimension(shape As Object, ByRef dblH As Double, ByRef dblW As Double, ByRef dblL As Double)

        Dim objComponent As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        dblH = objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value
        dblW = objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value
        dblL = objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value

    End Sub


End Class
