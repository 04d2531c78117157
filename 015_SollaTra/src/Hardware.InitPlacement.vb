' Sets up a drag-and-drop placement on a part and supplies the edge geometry that placement uses.
' InitPlacement reads the pick point, normal and element ID from the drag hook, calls
' SetFeaturesSuppressedState(True) and sizes the arrow from the camera scale. It then binds to
' either a face, with an optional nearest-vertex search, or an edge, choosing one of the edge's
' two faces, and stores the outcome in shared m_ fields. The edge helpers read m_iSelectedEdge and
' m_cIZBodyEdge, so an edge placement must run first. getEdgePoint supplies start, mid and end
' points, which getRadiusCurvedEdge and getEdgeLength turn into a radius or an arc length through
' the ratio of the arc's height to its chord.
Option Strict Off
Option Explicit On


Partial Public Class Hardware



    ''' <summary>
    ''' Returns True when the hit is a face found in the body's face list, or when it is an edge. A
    ''' hit of any other type leaves before the Try and returns the default False.
    ''' bSearchClosedVertex only affects the face path. Any exception inside the Try is printed to
    ''' the debug output and makes the result False.
    ''' </summary>
    Private Function InitPlacement(ByVal pDragDropHook As Object, ByVal bSearchClosedVertex As Boolean) As Boolean
        m_dPickPointX = pDragDropHook.HitElement.PickPointX
        m_dPickPointY = pDragDropHook.HitElement.PickPointY
        m_dPickPointZ = pDragDropHook.HitElement.PickPointZ

        Dim dblXFaceDir As Double
        Dim dblYFaceDir As Double
        Dim dblZFaceDir As Double
        Dim lSelectedFacePartSystemID As Long
        Dim bDispatchDrop As Boolean
        Dim bResult As Boolean

        ' The normal in the hit part's frame (the last level of the path), like the pick point: the
        ' part's own transform is applied to both below.
        dblXFaceDir = pDragDropHook.HitNormalX(pDragDropHook.ShapePath.Count)
        dblYFaceDir = pDragDropHook.HitNormalY(pDragDropHook.ShapePath.Count)
        dblZFaceDir = pDragDropHook.HitNormalZ(pDragDropHook.ShapePath.Count)

        ' The hit element's persistent ID is matched below against the body's face or edge IDs. A
        ' face ID that is not found leaves the result False.
        lSelectedFacePartSystemID = pDragDropHook.HitElement.PersID
        ' On an edge, the right button decides whether to switch to the smaller of the two
        ' adjacent faces.
        bDispatchDrop = pDragDropHook.RightButtonDown
        bResult = False
        ' -1 marks that no edge is selected. Only the edge branch overwrites it.
        m_iSelectedEdge = -1

        m_iVersion = VERSION

        m_bPlacementOnEdge = False

        If pDragDropHook.HitElementType <> DordaTra.EyeHitElementTypes.triElementHitTypeFace And pDragDropHook.HitElementType <> DordaTra.EyeHitElementTypes.triElementHitTypeEdge Then Exit Function

        Try

            m_objTShapePart = pDragDropHook.HitElement.Part(True)
            m_lIDPart = m_objTShapePart.InstanceShape.SystemID
            ' The count plus one is the position one past the shapes currently in the first
            ' history item.
            m_iFeaturesIdx = CInt(m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count + 1)
            ' SetFeaturesSuppressedState(True) is called before both updates. The matching call
            ' with False happens at the end and only when bResult is True.
            SetFeaturesSuppressedState(True)
            m_objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Update()
            m_objTShapePart.InstanceShape.Update()

            Dim dblZoom As Double

            dblZoom = m_objTShapePart.InstanceShape.Page.ActivePane.Camera.FieldOfView

            m_objTShapePart.InstanceShape.Page.ActivePane.Camera.FieldOfView = dblZoom

            Dim dblZOOM_current As Double

            dblZOOM_current = m_objTShapePart.InstanceShape.Page.ActivePane.Camera.Scale()
            ' dblZoom is reused as the current scale divided by 0.9. For a scale of 9, dblZoom is
            ' 10, dblZOOM_Scale is 9.01 / 11 ≈ 0.819 and the arrow length is 120 × 0.829 ≈ 99.5.
            dblZoom = dblZOOM_current / 0.9

            Dim dblZOOM_Scale As Double
            dblZOOM_Scale = (dblZOOM_current + 1 / 100) / (dblZoom + 1)

            m_dblLArrow = 120 * (dblZOOM_Scale + 1 / 100)

            ' A scale of 99 gives 120 × (99.01 / 111 + 0.01) ≈ 108.2, which becomes ≈ 541 after
            ' the factor of five.
            If dblZOOM_current > 90 Then m_dblLArrow = 5 * m_dblLArrow

            If pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeFace Then
                Dim matFace As ICAOCommon.ICMatrix4d
                Dim matFacePart As ICAOCommon.ICMatrix4d

                ' The face frame is built from the pick point and the normal. The axis and angle
                ' of this frame, and of the frame taken through the part's instance shape, are
                ' both kept in fields.
                matFace = GetFaceRotationMtrx(m_dPickPointX, m_dPickPointY, m_dPickPointZ, dblXFaceDir, dblYFaceDir, dblZFaceDir)

                matFace.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)

                matFacePart = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, matFace)

                matFacePart.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

                Dim rXTranslation As Double
                Dim rYTranslation As Double
                Dim rZTranslation As Double

                matFacePart.GetTranslation(rXTranslation, rYTranslation, rZTranslation)

                Dim pBack As interop.ValvaVik.IZElement
                Dim pZBody As interop.ValvaVik.IZPart
                Dim bFaceFounded As Boolean
                Dim lFaceIDs As Object
                Dim i As Integer
                Dim pBodyFace As interop.ValvaVik.IZBodyFace
                Dim lExternalVertexIDs As Object
                Dim pBodyVertex As interop.ValvaVik.IZBodyVertex
                Dim rDistance As Double
                Dim rMinDistance As Double
                Dim iMinVertex As Integer
                ' The same body object is assigned below to the face and vertex interfaces, so the
                ' helpers work on the body read here.
                pBack = Utils.XformShapeToIZElement(m_objTShapePart.InstanceShape)
                pZBody = pBack
                m_cIZBody = pZBody.GetBody(True)

                bFaceFounded = False
                lFaceIDs = m_cIZBody.GetFaceIds()
                ' A linear search finds the position of the hit ID in the face list.
                ' SetActiveTransformOnVertex receives that index, not the ID.
                For i = 0 To UBound(lFaceIDs)
                    If lSelectedFacePartSystemID = lFaceIDs(i) Then
                        m_iIdxSelectedFace = i
                        bFaceFounded = True
                        Exit For
                    End If
                Next

                If bFaceFounded Then

                    m_lSelectedFace = lSelectedFacePartSystemID

                    pBodyFace = m_cIZBody

                    lExternalVertexIDs = GetExternalVertex(pBodyFace, lSelectedFacePartSystemID)

                    pBodyVertex = m_cIZBody

                    ' m_iVertices holds the upper bound of the vertex array, which is one less
                    ' than the number of vertices.
                    m_iVertices = UBound(lExternalVertexIDs)

                    ' Without the search, m_iIdxSelectedVertex keeps its previous value and is
                    ' passed unchanged to SetActiveTransformOnVertex.
                    If bSearchClosedVertex Then

                        For i = 0 To UBound(lExternalVertexIDs)

                            Dim vPosition As Object

                            vPosition = pBodyVertex.GetPosition(lExternalVertexIDs(i))

                            ' Vertex positions are multiplied by 1000 to compare with the pick
                            ' point, as getEdgePoint does for edge points.
                            rDistance = Utils.GetPointDistance(m_dPickPointX, m_dPickPointY, m_dPickPointZ, vPosition(0) * 1000, vPosition(1) * 1000, vPosition(2) * 1000)

                            ' The first vertex seeds the minimum. A later vertex replaces it only
                            ' when it is strictly closer, so on a tie the earlier vertex wins.
                            If i = 0 Then
                                rMinDistance = rDistance
                                iMinVertex = i
                            Else
                                If rDistance < rMinDistance Then
                                    rMinDistance = rDistance
                                    iMinVertex = i
                                End If
                            End If

                        Next

                        m_iSelectedVertex = lExternalVertexIDs(iMinVertex)
                        m_iIdxSelectedVertex = iMinVertex

                    End If
                    SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)

                    m_bIsFaceTOPorBOTTOM = IsFaceTOPorBOTTOM()

                    bResult = True

                End If

            Else
                Dim i As Integer

                m_bPlacementOnEdge = True

                m_bDisplayOrigin = False

                Dim cVecZeroTheOrigin As ICAOCommon.ICVector4d
                Dim cVecDirection As ICAOCommon.ICVector4d
                Dim cVecCrossP As ICAOCommon.ICVector4d

                cVecZeroTheOrigin = New ICAOCommon.ICVector4d()
                cVecDirection = New ICAOCommon.ICVector4d()
                cVecCrossP = New ICAOCommon.ICVector4d()

                cVecCrossP.X = dblXFaceDir
                cVecCrossP.Y = dblYFaceDir
                cVecCrossP.Z = dblZFaceDir
                cVecCrossP.Normalize()

                Dim pBack As interop.ValvaVik.IZElement
                Dim pZBody As interop.ValvaVik.IZPart

                pBack = Utils.XformShapeToIZElement(m_objTShapePart.InstanceShape)
                pZBody = pBack
                m_cIZBody = pZBody.GetBody(True)
                ' The same body object is kept as the edge interface that getEdgePoint queries.
                m_cIZBodyEdge = m_cIZBody

                Dim objEdgeIDs As Object
                objEdgeIDs = m_cIZBody.GetEdgeIds()

                ' m_iIdxSelectedEdge is assigned only when the ID is found in the edge list.
                For i = 0 To UBound(objEdgeIDs)
                    If lSelectedFacePartSystemID = objEdgeIDs(i) Then
                        m_iIdxSelectedEdge = i
                        Exit For
                    End If
                Next

                ' The edge ID itself, not its index, is what getEdgePoint passes to the edge
                ' queries.
                m_iSelectedEdge = lSelectedFacePartSystemID

                If bDispatchDrop Then

                    Dim objFacesIDs As Object
                    Dim pBodyFace As interop.ValvaVik.IZBodyFace
                    Dim pFace As interop.ValvaVik.IZFace
                    Dim rArea As Double
                    Dim rArea1 As Double
                    Dim rArea2 As Double

                    objFacesIDs = Nothing
                    ' Indices 0 and 1 of the adjacent face IDs are read below, so the edge needs
                    ' two faces.
                    m_cIZBodyEdge.GetEdgeFaceIds(m_iSelectedEdge, objFacesIDs)

                    pBodyFace = m_cIZBody

                    pFace = pBodyFace.GetFace(objFacesIDs(0))
                    ' GetArea is called with 0.001 as its first argument. Its third argument holds
                    ' the value compared below.
                    pFace.GetArea(0.001, rArea, rArea1)

                    pFace = pBodyFace.GetFace(objFacesIDs(1))
                    pFace.GetArea(0.001, rArea, rArea2)

                    m_iIdxSelectedFace = 0
                    ' Index 1 is chosen only when its area is strictly smaller, so equal areas
                    ' keep face 0.
                    If rArea2 < rArea1 Then
                        m_iIdxSelectedFace = 1
                    End If
                    SetActiveTransformOnFace(m_iIdxSelectedFace)
                    SwitchToFace()

                Else

                    ' Without the right button the first adjacent face is used, and no switch is
                    ' made.
                    m_iIdxSelectedFace = 0
                    SetActiveTransformOnFace(m_iIdxSelectedFace)

                End If

                bResult = True

            End If
            If bResult Then SetFeaturesSuppressedState(False)

        Catch ex As Exception

            bResult = False

            Debug.Print("Error in Hardware.InitPlacement")
            Debug.Print(ex.ToString())

        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Returns False and leaves dRadius unchanged unless the placement is on a curved edge with a
    ''' nonzero chord. The radius comes from the chord c and the height h of the mid point above it:
    ''' R = (h² + (c/2)²) / (2h).
    ''' </summary>
    Private Function getRadiusCurvedEdge(ByRef dRadius As Double) As Boolean

        Dim bResult As Boolean
        bResult = False

        If m_bPlacementOnCurvedEdge Then

            Dim cP1 As ICAOCommon.ICVector4d
            Dim cP2 As ICAOCommon.ICVector4d
            Dim cP3 As ICAOCommon.ICVector4d

            cP1 = getEdgePoint(m_iSelectedEdge, 0)
            cP3 = getEdgePoint(m_iSelectedEdge, 2)
            cP2 = getEdgePoint(m_iSelectedEdge, 1)

            Dim dblSide1 As Double
            Dim dblSide2 As Double
            Dim dRad As Double

            dblSide1 = Utils.GetPointDistance(cP1.X, cP1.Y, cP1.Z, cP3.X, cP3.Y, cP3.Z)

            Dim dblMidAlt As Double

            ' A closed edge has a zero chord, so no radius can be computed from it.
            If dblSide1 = 0 Then Return False

            dblMidAlt = Utils.GetPointDistance(cP1.X, cP1.Y, cP1.Z, cP2.X, cP2.Y, cP2.Z)
            ' h comes from Pythagoras on half the chord, treating the mid point as equidistant
            ' from both ends.
            dblSide2 = Math.Sqrt(dblMidAlt * dblMidAlt - dblSide1 / 2 * dblSide1 / 2)

            Dim dblR As Double
            dblR = dblSide2 / dblSide1

            Dim dblRquadra As Double

            dblRquadra = Math.Sqrt(dblR * dblR + 1 / 4)
            ' With dblR = h / c, this equals the sagitta formula. For a half circle of radius 10:
            ' c = 20, the start-to-mid distance is 14.142, h = 10, dblR = 0.5 and dRad = 20 × 0.5
            ' / 1 = 10.
            dRad = Math.Abs(dblSide1 * (dblRquadra * dblRquadra) / (dblR * 2))

            ' Only for face index 0 is the radius reduced by m_dOffset.
            If m_iIdxSelectedFace = 0 Then dRad = dRad - m_dOffset

            dRadius = dRad

            bResult = True
        Else

        End If
        Return bResult
    End Function

    ''' <summary>
    ''' A straight edge gives the start-to-end distance. A curved edge gives the arc length and also
    ''' sets m_bClockWiseOrder. A curved edge with a zero chord returns 0.
    ''' </summary>
    Private Function getEdgeLength() As Double
        Dim dLen As Double
        dLen = 0

        If Not m_bPlacementOnCurvedEdge Then

            Dim cP1 As ICAOCommon.ICVector4d
            Dim cP2 As ICAOCommon.ICVector4d

            cP1 = getEdgePoint(m_iSelectedEdge, 0)
            cP2 = getEdgePoint(m_iSelectedEdge, 2)
            dLen = Utils.GetPointDistance(cP1.X, cP1.Y, cP1.Z, cP2.X, cP2.Y, cP2.Z)

        Else

            Dim cP1 As ICAOCommon.ICVector4d
            Dim cP2 As ICAOCommon.ICVector4d
            Dim cP3 As ICAOCommon.ICVector4d

            cP1 = getEdgePoint(m_iSelectedEdge, 0)
            cP2 = getEdgePoint(m_iSelectedEdge, 2)
            ' Here cP2 is the end and cP3 the mid point, the reverse of the naming in
            ' getRadiusCurvedEdge.
            cP3 = getEdgePoint(m_iSelectedEdge, 1)

            Dim dblSide1 As Double
            Dim dblSide2 As Double

            dblSide1 = Utils.GetPointDistance(cP1.X, cP1.Y, cP1.Z, cP2.X, cP2.Y, cP2.Z)

            Dim dblMidAlt As Double

            If dblSide1 = 0 Then Exit Function

            dblMidAlt = Utils.GetPointDistance(cP1.X, cP1.Y, cP1.Z, cP3.X, cP3.Y, cP3.Z)
            dblSide2 = Math.Sqrt(dblMidAlt * dblMidAlt - dblSide1 / 2 * dblSide1 / 2)


            Dim dblR As Double

            dblR = dblSide2 / dblSide1

            ' The points are passed in start, mid, end order. A counter-clockwise result flips the
            ' sign of the ratio passed on.
            m_bClockWiseOrder = ArePointsClockwise(cP1, cP3, cP2)

            If m_bClockWiseOrder = False Then dblR = -dblR

            dLen = calcLenOfArc(cP1.X, cP1.Y, cP1.Z, cP2.X, cP2.Y, cP2.Z, dblR)


        End If

        Return dLen

    End Function

    ''' <summary>
    ''' iPoint 0 selects the start, 1 the mid point and any other value the end. Coordinates are
    ''' multiplied by 1000. A nonzero dOffset moves the point along the vector returned with it, and
    ''' at the end by -dOffset instead.
    ''' </summary>
    Private Function getEdgePoint(ByVal lEdgeID As Long, ByVal iPoint As Integer, Optional ByVal dOffset As Double = 0) As ICAOCommon.ICVector4d
        Dim cPoint As interop.ValvaVik.ZMathPoint = Nothing
        Dim cVec As interop.ValvaVik.ZMathVector = Nothing

        Dim cZVec As ICAOCommon.ICVector4d
        Dim cVecDir As ICAOCommon.ICVector4d

        cZVec = New ICAOCommon.ICVector4d()
        cVecDir = New ICAOCommon.ICVector4d()

        If iPoint = 0 Then
            m_cIZBodyEdge.GetEdgeStartInfo(lEdgeID, cPoint, cVec)
            cZVec.SetPosition(cPoint.X * 1000, cPoint.Y * 1000, cPoint.Z * 1000)
            If dOffset <> 0 Then
                cVecDir.SetPosition(cVec.X, cVec.Y, cVec.Z)
                cZVec.MoveAlongVector(cVecDir, dOffset)
            End If
            getEdgePoint = cZVec
        Else
            If iPoint = 1 Then
                m_cIZBodyEdge.GetEdgeMidInfo(lEdgeID, cPoint, cVec)
                cZVec.SetPosition(cPoint.X * 1000, cPoint.Y * 1000, cPoint.Z * 1000)
                If dOffset <> 0 Then
                    cVecDir.SetPosition(cVec.X, cVec.Y, cVec.Z)
                    cZVec.MoveAlongVector(cVecDir, dOffset)
                End If
                getEdgePoint = cZVec
            Else
                m_cIZBodyEdge.GetEdgeEndInfo(lEdgeID, cPoint, cVec)
                cZVec.SetPosition(cPoint.X * 1000, cPoint.Y * 1000, cPoint.Z * 1000)
                If dOffset <> 0 Then
                    cVecDir.SetPosition(cVec.X, cVec.Y, cVec.Z)
                    cZVec.MoveAlongVector(cVecDir, -dOffset)
                End If
                getEdgePoint = cZVec
            End If
        End If


    End Function


    ''' <summary>
    ''' Computes the arc length from the chord's end points and Rapporto, the height over the chord.
    ''' The radius is recovered as in getRadiusCurvedEdge. Half the central angle is asin((c/2) /
    ''' R), written as Atan(x / Sqrt(1 − x²)). Both the radius and the major-arc test use the
    ''' absolute value, so the sign of Rapporto does not change the result.
    ''' </summary>
    Private Function calcLenOfArc(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal Rapporto As Double) As Double
        Dim dbDist As Double

        dbDist = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1) + (z2 - z1) * (z2 - z1))

        Dim dbR2 As Double

        dbR2 = Math.Sqrt(Rapporto * Rapporto + 1 / 4)

        Dim dialt As Double

        dialt = Math.Abs(dbDist * (dbR2 * dbR2) / (Rapporto * 2))

        Dim Dangle As Double

        Dim dbd3 As Double

        dbd3 = (dbDist / 2) / dialt
        Dangle = Math.Atan(dbd3 / (Math.Sqrt(-dbd3 * dbd3 + 1)))
        Dangle = Dangle * 2

        ' For a quarter circle of radius 10: c = 14.142, Rapporto ≈ 0.2071, R = 10, dbd3 ≈ 0.7071,
        ' the angle is 90 and the length ≈ 15.71.
        Dangle = Dangle * 180 / Math.PI

        ' A height above half the chord means more than a half circle, so the major arc is taken.
        ' Chord 20 with Rapporto 1 gives R = 12.5 and an angle ≈ 106.26, which becomes 253.74, for
        ' a length ≈ 55.36.
        If Math.Abs(Rapporto) > 0.5 Then
            If Dangle < 180 Then
                Dangle = 360 - Dangle
            End If
        End If

        calcLenOfArc = dialt * Math.PI * Dangle / 180

    End Function

    Private Function calcLenOfArcWithOffset(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal Rapporto As Double, ByVal dOffset As Double) As Double
        Dim dbDist As Double

        dbDist = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1) + (z2 - z1) * (z2 - z1))

        Dim dbR2 As Double

        dbR2 = Math.Sqrt(Rapporto * Rapporto + 1 / 4)

        Dim dialt As Double

        dialt = Math.Abs(dbDist * (dbR2 * dbR2) / (Rapporto * 2))

        Dim Dangle As Double

        Dim dbd3 As Double

        dbd3 = (dbDist / 2) / dialt
        Dangle = Math.Atan(dbd3 / (Math.Sqrt(-dbd3 * dbd3 + 1)))
        Dangle = Dangle * 2

        Dangle = Dangle * 180 / Math.PI

        ' As in calcLenOfArc, the angle switches to the major arc, and the length is taken
        ' on the radius reduced by dOffset.
        If Math.Abs(Rapporto) > 0.5 Then
            If Dangle < 180 Then
                Dangle = 360 - Dangle
            End If
        End If

        ' For a quarter circle of radius 10 with dOffset 2, the length is 8 × π / 2 ≈ 12.57.
        calcLenOfArcWithOffset = ((dialt - dOffset) * Math.PI * Dangle / 180)

    End Function

    ''' <summary>
    ''' The sign of the 2D cross product of (cVec1 − cVec2) and (cVec3 − cVec2) decides. Z is
    ''' ignored, so the test runs in the XY projection. Collinear points give zero and count as
    ''' clockwise.
    ''' </summary>
    Private Function ArePointsClockwise(ByVal cVec1 As ICAOCommon.ICVector4d, ByVal cVec2 As ICAOCommon.ICVector4d, ByVal cVec3 As ICAOCommon.ICVector4d) As Boolean

        ArePointsClockwise = False

        Dim lineX As Double
        Dim lineY As Double
        Dim arcPointX As Double
        Dim arcPointY As Double

        lineX = cVec1.X - cVec2.X
        lineY = cVec1.Y - cVec2.Y
        arcPointX = cVec3.X - cVec2.X
        arcPointY = cVec3.Y - cVec2.Y

        If lineX * arcPointY - lineY * arcPointX >= 0 Then
            'Clockwise
            ArePointsClockwise = True
        Else
            'Counter Clockwise
        End If

    End Function

End Class
