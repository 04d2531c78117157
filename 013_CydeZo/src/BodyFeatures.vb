' Classifies a part by which way its history shapes point relative to a chosen top face of its
' body. The constructor takes the part's body. GetFeatureIndex then picks the top face through
' searchRefFace and searchOppositeRefFace, and builds m_cMtrx and m_cOriginPt from it in
' GetTransformationMatrix. It then compares each later history shape's normal, mapped into that
' face frame, with +Z. The direction counts give a code from 0 to 4, with blend, chamfer or draft
' features and PROPanel taper angles as a fallback. m_cMtrx is shared state read by
' getSweepNormal, so that method works only after GetFeatureIndex has built it.
Imports GARDENIAPannello
Imports ICAOCommon
Imports BelneLio
Imports interop.ValvaVik
Imports DordaTra
Public Class BodyFeatures

    Private m_cIZBody As IZBody
    ''' <summary>
    ''' Id of the chosen top face; set in GetFeatureIndex and read by GetTransformationMatrix, which
    ''' therefore has to run after the face search.
    ''' </summary>
    Private m_lIDFace As Long
    ''' <summary>
    ''' Origin on the top face in the mapped frame; created in GetTransformationMatrix and
    ''' overwritten in GetFeatureIndex when the face runs along Y.
    ''' </summary>
    Private m_cOriginPt As ICVector4d
    ''' <summary>
    ''' Maps coordinates already multiplied by 1000 into the top-face frame; it is also applied to
    ''' every shape normal that gets counted.
    ''' </summary>
    Private m_cMtrx As ICMatrix4d
    Private m_objShape As Object
    Private m_cIZElement As IZElement

    Public Sub New()

    End Sub

    ''' <summary>
    ''' When GetBody throws, m_cIZBody is left Nothing, so GetFeatureIndex returns 0 without
    ''' touching the body.
    ''' </summary>
    Public Sub New(ByVal cIZelm As IZElement, ByVal objShape As Object)

        m_objShape = objShape
        m_cIZElement = cIZelm

        Dim cIZPart As IZPart = m_cIZElement
        Try
            m_cIZBody = cIZPart.GetBody(True)
        Catch ex As Exception
            m_cIZBody = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns 1 when counted shapes point only along +Z of the face frame, 2 only against it, 3
    ''' both ways, and 4 when only other directions occur or a blend, chamfer, draft or PROPanel
    ''' taper is found. Otherwise it returns 0, including when there is no body or no top face. For
    ''' example, two shapes along +Z and one sideways give cntAtRight 2 and cntAtLeft 0, hence 1.
    ''' </summary>
    Public Function GetFeatureIndex() As Integer

        Dim iRes As Integer = 0

        If Not m_cIZBody Is Nothing Then
            m_lIDFace = GetIdOfTopFace()
            If m_lIDFace > 0 Then
                Dim cPt0 As ZMathPoint = Nothing
                Dim cVec0 As ZMathVector = Nothing
                Dim cIZBodyFace As IZBodyFace = m_cIZBody
                cIZBodyFace.GetFaceMidInfo(m_lIDFace, cPt0, cVec0)

                Debug.Print("Normale Faccia Top : " & cVec0.x & "   " & cVec0.y & "   " & cVec0.z)

                ' Must come after the top-face search because GetTransformationMatrix reads
                ' m_lIDFace; it also recreates m_cOriginPt.
                m_cMtrx = GetTransformationMatrix(m_cIZElement)
                Dim cPt1 As New ICVector4d
                Dim cPt2 As New ICVector4d
                Dim oRes As Object = cIZBodyFace.GetFaceBoundingBox(m_lIDFace)
                ' The six bounding-box values form two corners; each is multiplied by 1000 and
                ' mapped into the face frame.
                cPt1.SetPosition(CDbl(oRes(0)) * 1000, CDbl(oRes(1)) * 1000, CDbl(oRes(2)) * 1000)
                cPt2.SetPosition(CDbl(oRes(3)) * 1000, CDbl(oRes(4)) * 1000, CDbl(oRes(5)) * 1000)
                cPt1 = m_cMtrx.MultiplyByVector(cPt1)
                cPt2 = m_cMtrx.MultiplyByVector(cPt2)
                Debug.Print(cPt1.x & "   " & cPt1.y & "   " & cPt1.z)
                Debug.Print(cPt2.x & "   " & cPt2.y & "   " & cPt2.z)

                ' When the mapped box is longer in Y than in X, m_cMtrx itself is changed by
                ' SetRotation, so every shape normal below is also compared in that changed frame.
                ' Corners (0,0,0) and (50,300,0), for example, give 300 > 50 and take this branch.
                If Math.Abs(cPt2.y - cPt1.y) > Math.Abs(cPt2.x - cPt1.x) Then
                    'Mi trovo faccia ai piedi lato corto lungo l'asse y

                    m_cMtrx.SetRotation(3, -90, True)
                    ' The corners are rebuilt from the raw box because cPt1 and cPt2 already hold
                    ' values mapped by the earlier matrix.
                    cPt1.SetPosition(CDbl(oRes(0)) * 1000, CDbl(oRes(1)) * 1000, CDbl(oRes(2)) * 1000)
                    cPt2.SetPosition(CDbl(oRes(3)) * 1000, CDbl(oRes(4)) * 1000, CDbl(oRes(5)) * 1000)
                    cPt1 = m_cMtrx.MultiplyByVector(cPt1)
                    cPt2 = m_cMtrx.MultiplyByVector(cPt2)
                    Debug.Print(cPt1.x & "   " & cPt1.y & "   " & cPt1.z)
                    Debug.Print(cPt2.x & "   " & cPt2.y & "   " & cPt2.z)

                    ' The new origin mixes corners: x and z from the first, y from the second.
                    m_cOriginPt.SetPosition(cPt1.x, cPt2.y, cPt1.z)
                End If

                Dim cntAtRight As Integer = 0
                Dim cntAtLeft As Integer = 0
                Dim cntOther As Integer = 0
                Dim vecAtRight As New ICVector4d
                ' +Z of the face frame is the reference: a normal in the same direction counts as
                ' right, an opposite one as left, anything else as other.
                vecAtRight.SetPosition(0, 0, 1)    'Operculo piazzato a sinistra
                Dim iResAccum1 As Integer

                ' Counting starts at index 2, so the first history shape is never compared.
                iResAccum1 = m_objShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                For c As Integer = 2 To iResAccum1
                    ' A shape whose access or normal throws, including the exception passed on by
                    ' getSweepNormal, is skipped and counted nowhere.
                    Try
                        Dim objShape As Object
                        objShape = m_objShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(c)
                        Debug.Print(objShape.name)
                        If objShape.suppressed = False Then
                            If objShape.Type = EyeShapeTypes.triGeneralSweepShape Then
                                ' getSweepNormal already applies m_cMtrx after the shape's own
                                ' sizebox transform.
                                Dim vecAtOther As ICVector4d = getSweepNormal(objShape)
                                If vecAtRight.GetColinearStatus(vecAtOther) = ICVector4d.ICColinearStatus.ICSameDirection Then
                                    cntAtRight += 1
                                ElseIf vecAtRight.GetColinearStatus(vecAtOther) = ICVector4d.ICColinearStatus.ICOppositeDirection Then
                                    cntAtLeft += 1
                                Else
                                    cntOther += 1
                                End If
                            Else
                                Dim dX, dY, dZ As Double
                                ' Non-sweep shapes report their normal through getnormal, and it
                                ' is mapped only by m_cMtrx.
                                objShape.getnormal(dX, dY, dZ)
                                Dim vecAtOther As New ICVector4d
                                vecAtOther.SetPosition(dX, dY, dZ)
                                vecAtOther = m_cMtrx.MultiplyByVector(vecAtOther)

                                If vecAtRight.GetColinearStatus(vecAtOther) = ICVector4d.ICColinearStatus.ICSameDirection Then
                                    cntAtRight += 1
                                ElseIf vecAtRight.GetColinearStatus(vecAtOther) = ICVector4d.ICColinearStatus.ICOppositeDirection Then
                                    cntAtLeft += 1
                                Else
                                    cntOther += 1
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next


                Dim iAtRightAccum As Integer
                ' Along and against +Z outrank other: a sideways shape decides the result only
                ' when none points along or against +Z.
                If cntAtRight > 0 And cntAtLeft = 0 Then
                    iAtRightAccum = 1
                ElseIf cntAtRight = 0 And cntAtLeft > 0 Then
                    iAtRightAccum = 2
                ElseIf cntAtRight > 0 And cntAtLeft > 0 Then
                    iAtRightAccum = 3
                ElseIf cntOther > 0 Then
                    iAtRightAccum = 4
                Else
                    ' Reached only when all three counts are zero, that is, no shape was compared;
                    ' the part's features and panel taper then decide between 4 and 0.
                    If (cntAtRight = 0 And cntAtLeft = 0) Then

                        'VERIFICO SE C'è UN BLEND
                        Try
                            'Blend retangular Shape
                            Dim cIZPart As IZPart = m_cIZElement
                            Dim cIZPartFeatureMgr As IZPartFeatureMgr = cIZPart
                            ' Any blend, chamfer or draft feature ends the method with 4; an
                            ' exception here falls through to the panel check.
                            If cIZPartFeatureMgr.GetFeaturesCount > 0 Then
                                Dim cIZFeatureColl As Object = cIZPartFeatureMgr.GetFeatures
                                For i As Integer = 0 To cIZPartFeatureMgr.GetFeaturesCount - 1
                                    Dim cIZFeature As IZFeature = cIZFeatureColl(i)
                                    If cIZFeature.Type = eZFeatureType.Z_FEATURE_BLEND Or _
                                        cIZFeature.Type = eZFeatureType.Z_FEATURE_CHAMFER Or _
                                        cIZFeature.Type = eZFeatureType.Z_FEATURE_DRAFT Then
                                        Return 4
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try

                        ' A nonzero bottom or top draft angle on the PROPanel shape's sweep also
                        ' gives 4.
                        Try
                            'Blend Circular parts
                            Dim cIShapePanel As Object = GetIShapePanelFromPart(m_objShape)

                            If Not cIShapePanel Is Nothing Then
                                Dim dAngle As Double = 0
                                Dim dOrient As Double = 0

                                getTaperStartReshape(cIShapePanel, dAngle, dOrient)
                                If dAngle <> 0 Then
                                    Return 4
                                End If

                                getTaperEndReshape(cIShapePanel, dAngle, dOrient)
                                If dAngle <> 0 Then
                                    Return 4
                                End If

                            End If

                        Catch ex As Exception

                        End Try

                    End If
                End If
                ' Stays 0 only when none of the branches above assigned it.
                Return iAtRightAccum
            End If
        End If
        Return iRes

    End Function

    ''' <summary>
    ''' Returns the first history shape, counting from 1, whose first variable component has a name
    ''' entry at index 1 starting with "PROPanel", compared over 8 characters. Shapes without a
    ''' variable component are passed over, and Nothing is returned when none matches or there is no
    ''' history.
    ''' </summary>
    Private Function GetIShapePanelFromPart(ByVal objParent As Object) As Object
        If objParent.Components(EyeShapeComponentTypes.triHistory).Count > 0 Then
            Dim i As Integer

            For i = 1 To objParent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                Dim objShape As Object
                objShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(i)

                If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                    Dim objRetVal As Object

                    objRetVal = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

                    If Left(objRetVal.Variable(EyeVariableComponentVariables.triName, 1).Value, 8) = "PROPanel" Then
                        Return objShape
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Reads the bottom draft-plane angle and orientation from the shape's first sweep component
    ''' into the two ByRef outputs.
    ''' </summary>
    Public Sub getTaperStartReshape(ByVal objShape As Object, ByRef dAngle As Double, ByRef dOrientation As Double)
        Dim objSweepShape As Object
        objSweepShape = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        dAngle = objSweepShape.Variable(EyeSolidComponentVariables.triDraftPlaneBottom).Value
        dOrientation = objSweepShape.Variable(EyeSolidComponentVariables.triDraftPlaneOrientBottom).Value

    End Sub


    ''' <summary>
    ''' Same as getTaperStartReshape, but reads the top draft plane.
    ''' </summary>
    Public Sub getTaperEndReshape(ByVal objShape As Object, ByRef dAngle As Double, ByRef dOrientation As Double)

        Dim objSweepShape As Object
        objSweepShape = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        dAngle = objSweepShape.Variable(EyeSolidComponentVariables.triDraftPlaneTop).Value
        dOrientation = objSweepShape.Variable(EyeSolidComponentVariables.triDraftPlaneOrientTop).Value

    End Sub
    ''' <summary>
    ''' The first pass requires an opposite-facing partner face; if none qualifies, a second pass
    ''' takes the largest planar face alone. That pass uses a freshly fetched id list because the
    ''' first pass may have set rejected entries to -1. Any exception yields 0, which
    ''' GetFeatureIndex treats as no top face.
    ''' </summary>
    Private Function GetIdOfTopFace() As Long
        Dim lRes As Long = 0
        Try
            Dim oFacesID As Object = m_cIZBody.GetFaceIds()
            lRes = searchRefFace(oFacesID, True)
            If lRes = 0 Then
                lRes = searchRefFace(m_cIZBody.GetFaceIds(), False)
            End If
            Return lRes
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Picks the planar face with the largest estimated area among positive ids, so entries set to
    ''' -1 are ignored. Ties keep the earlier face, and zero-area faces are never picked because
    ''' dAreaMax starts at 0.
    ''' </summary>
    Private Function searchRefFace(ByRef oFacesID As Object, ByVal bSearchOpposite As Boolean) As Long

        Dim cPt0 As ZMathPoint = Nothing
        Dim cVec0 As ZMathVector = Nothing

        Dim cIZBodyFace As IZBodyFace = m_cIZBody
        Dim dArea, dAreaMax As Double
        Dim lFaceMax As Long
        Dim iIdx As Integer
        Dim i As Integer
        For i = 0 To UBound(oFacesID)
            If oFacesID(i) > 0 Then
                ' The default member of cIZBodyFace, indexed by face id, is compared with the
                ' plane surface type, so only planar faces take part.
                If cIZBodyFace(CInt(oFacesID(i))) = eZSurfaceType.Z_SURFACE_PLANE Then

                    Dim oRes As Object = cIZBodyFace.GetFaceBoundingBox(oFacesID(i))
                    cIZBodyFace.GetFaceMidInfo(oFacesID(i), cPt0, cVec0)

                    Debug.Print(CDbl(oRes(0)) * 1000 & "   " & CDbl(oRes(1)) * 1000 & "   " & CDbl(oRes(2)) * 1000)
                    Debug.Print(CDbl(oRes(3)) * 1000 & "   " & CDbl(oRes(4)) * 1000 & "   " & CDbl(oRes(5)) * 1000)
                    Debug.Print(cVec0.x, cVec0.y, cVec0.z)

                    Dim cPt1 As New ICVector4d
                    Dim cPt2 As New ICVector4d
                    Dim dWidth, dLength As Double
                    cPt1.SetPosition(CDbl(oRes(0)) * 1000, CDbl(oRes(1)) * 1000, CDbl(oRes(2)) * 1000)
                    cPt2.SetPosition(CDbl(oRes(3)) * 1000, CDbl(oRes(4)) * 1000, CDbl(oRes(5)) * 1000)
                    ' A box that is flat in z (same z to 3 decimals) uses its x and y extents:
                    ' corners (0,0,10) and (200,100,10) give 200 × 100 = 20000. Otherwise width is
                    ' measured in the xy plane at the first corner's z. Length runs from the first
                    ' corner to the point at the second corner's z.
                    If Math.Round(cPt1.z, 3) = Math.Round(cPt2.z, 3) Then
                        dWidth = Math.Abs(cPt2.x - cPt1.x)
                        dLength = Math.Abs(cPt2.y - cPt1.y)
                    Else
                        dWidth = Utils.GetPointDistance(cPt1.x, cPt1.y, cPt1.z, cPt2.x, cPt2.y, cPt1.z)
                        dLength = Utils.GetPointDistance(cPt1.x, cPt1.y, cPt1.z, cPt1.x, cPt1.y, cPt2.z)
                    End If

                    dArea = dWidth * dLength
                    Debug.Print("Face ", oFacesID(i), dArea)
                    If dArea > dAreaMax Then
                        dAreaMax = dArea
                        lFaceMax = oFacesID(i)
                        iIdx = i
                    End If
                End If
            End If
        Next
        ' When the best face has no opposite-facing partner, it is marked -1 in the same array and
        ' the search recurses. Each round removes one face, so the search ends with a match, or
        ' with 0 once no planar face of positive area is left.
        If bSearchOpposite And lFaceMax > 0 Then
            If searchOppositeRefFace(oFacesID, lFaceMax) Then
                Return lFaceMax
            Else
                oFacesID(iIdx) = -1
                Return searchRefFace(oFacesID, True)
            End If
        End If
        Return lFaceMax

    End Function

    ''' <summary>
    ''' Returns True on the first other positive planar face whose mid normal GetColinearStatus
    ''' reports as opposite to lIDFace's normal; otherwise the False set at the start stands.
    ''' lIDFace is only read.
    ''' </summary>
    Private Function searchOppositeRefFace(ByVal vFacesID As Object, ByRef lIDFace As Long) As Boolean

        Dim cPt0 As ZMathPoint = Nothing
        Dim cVec0 As ZMathVector = Nothing
        Dim cVec1 As New ICVector4d
        Dim cVec2 As New ICVector4d
        searchOppositeRefFace = False
        Dim cIZBodyFace As IZBodyFace = m_cIZBody
        cIZBodyFace.GetFaceMidInfo(lIDFace, cPt0, cVec0)
        Debug.Print("RefFace Direction : ", cVec0.x, cVec0.y, cVec0.z)
        cVec1.SetPosition(cVec0.x, cVec0.y, cVec0.z)
        Dim i As Integer
        For i = 0 To UBound(vFacesID)
            If vFacesID(i) > 0 And vFacesID(i) <> lIDFace Then
                If cIZBodyFace(CInt(vFacesID(i))) = eZSurfaceType.Z_SURFACE_PLANE Then
                    cIZBodyFace.GetFaceMidInfo(vFacesID(i), cPt0, cVec0)
                    Debug.Print("RefFace Found : ", cVec0.x, cVec0.y, cVec0.z)
                    cVec2.SetPosition(cVec0.x, cVec0.y, cVec0.z)
                    If cVec1.GetColinearStatus(cVec2) = ICVector4d.ICColinearStatus.ICOppositeDirection Then
                        Return True
                    End If
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Builds a rotation taking +Z at the world origin to the face normal at the face midpoint.
    ''' A normal whose components add up below zero is reversed, so faces with opposite normals give
    ''' the same matrix and a tilted normal keeps its line.
    ''' Also creates m_cOriginPt from the transformed first bounding-box corner.
    ''' </summary>
    Private Function GetTransformationMatrix(ByVal cIZElement As IZElement) As ICMatrix4d

        ' The face midpoint is multiplied by 1000, while the normal is used as returned.
        Dim cIZFace As IZBodyFace = m_cIZBody
        Dim zFaceOrig As ZMathPoint = Nothing
        Dim zFaceVect As ZMathVector = Nothing
        cIZFace.GetFaceMidInfo(m_lIDFace, zFaceOrig, zFaceVect)
        Debug.Print("Plane Origin  " & (zFaceOrig.x * 1000) & "  " & (zFaceOrig.y * 1000) & "  " & (zFaceOrig.z * 1000))
        Debug.Print("Plane Normal  " & zFaceVect.x & "   " & zFaceVect.y & "   " & zFaceVect.z)
        Dim cMtrx As New ICMatrix4d
        Dim cVectY As New ICVector4d
        Dim cVectX As New ICVector4d
        Dim cVectTempX As New ICVector4d
        Dim cVectTempY As New ICVector4d
        Dim cVectRotAx As New ICVector4d

        ' For example, (0,0,-1) sums to -1 and becomes (0,0,1), and (0.6,-0.8,0) sums to -0.2 and
        ' becomes (-0.6,0.8,0), while (1,0,0) is kept.
        Dim dSign As Double = If(zFaceVect.x + zFaceVect.y + zFaceVect.z < 0, -1.0, 1.0)
        cVectX.SetPosition(dSign * zFaceVect.x, dSign * zFaceVect.y, dSign * zFaceVect.z)
        cVectTempY.SetPosition(zFaceOrig.x * 1000, zFaceOrig.y * 1000, zFaceOrig.z * 1000)
        cVectY.SetPosition(0, 0, 1)
        cVectTempX.SetPosition(0, 0, 0)
        cMtrx.SetRotationFromPtAndVecToPtAndVec(cVectTempX, cVectY, cVectTempY, cVectX)

        Dim dAngle As Double
        cMtrx.GetVectorAxisAndAngle(cVectRotAx, dAngle)

        Dim oobjPt As Object
        Dim cPoint0 As New ICVector4d
        Dim coPoint0 As New ICVector4d

        Dim cIZBodyFace As IZBodyFace = m_cIZBody
        ' A new vector is made on each call, so the Y-long branch of GetFeatureIndex later writes
        ' into this instance.
        m_cOriginPt = New ICVector4d
        oobjPt = cIZBodyFace.GetFaceBoundingBox(m_lIDFace)

        cPoint0.SetPosition(CDbl(oobjPt(0)) * 1000, CDbl(oobjPt(1)) * 1000, CDbl(oobjPt(2)) * 1000)
        cPoint0 = cMtrx.MultiplyByVector(cPoint0)
        m_cOriginPt.SetPosition(cPoint0.x, cPoint0.y, cPoint0.z)
        Return cMtrx

    End Function


    ''' <summary>
    ''' Both name entries must match: index 0 "JalsarioEng" and index 1 "Slot_Auto".
    ''' </summary>
    Private Function isSlotAuto(ByVal objIShape As Object) As Boolean
        ' A shape without any variable component is never treated as a slot.
        If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objRetVal As Object

            objRetVal = objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If objRetVal.Variable(EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" And objRetVal.Variable(EyeVariableComponentVariables.triName, 1).value = "Slot_Auto" Then
                isSlotAuto = True
            Else
                isSlotAuto = False
            End If
        Else
            isSlotAuto = False
        End If
    End Function


    ''' <summary>
    ''' Profile normal, mapped through the shape's sizebox-to-parent transform and then m_cMtrx. If
    ''' anything throws, the exception is passed on to the caller.
    ''' </summary>
    Private Function getSweepNormal(ByVal objIShape As Object) As ICVector4d
        Dim cVec As New ICVector4d

        Try
            Dim cIZElement As IZElement
            ' The shape is converted to an IZElement and read as a sweep feature to get its
            ' cross-section profile axes; only the normal axis is kept.
            cIZElement = Utils.XformShapeToIZElement(objIShape)

            Dim SwpShape As IZSweepFeature = cIZElement

            Dim crossSctn As IZProfile = SwpShape.CrossSection
            Dim XAxis As Object = Nothing
            Dim Yaxis As Object = Nothing
            Dim NormalAxis As Object = Nothing

            crossSctn.GetProfileXYAxes(XAxis, Yaxis, NormalAxis)

            cVec.SetPosition(NormalAxis(0), NormalAxis(1), NormalAxis(2))

            ' For matching slot shapes, the profile normal is replaced before both transforms: a
            ' shape position with x exactly 0 gives (-1,0,0), and any other x gives (1,0,0).
            If isSlotAuto(objIShape) Then
                Dim dx As Double
                Dim dy As Double
                Dim dz As Double
                Utils.GetShapePosition(objIShape, dx, dy, dz)

                If dx = 0 Then
                    cVec.SetPosition(-1, 0, 0)
                Else
                    cVec.SetPosition(1, 0, 0)
                End If
            End If

            Dim cIctrX As New ICShape
            cIctrX.Shape = objIShape

            Dim cMtxRes As ICMatrix4d
            cMtxRes = cIctrX.SizeboxToParentTransform

            cVec = cMtxRes.MultiplyByVector(cVec)
            ' Relies on m_cMtrx already being built, which GetFeatureIndex does before it calls
            ' this method.
            cVec = m_cMtrx.MultiplyByVector(cVec)
        Catch ex As Exception
            Throw
        End Try

        Return cVec

    End Function

End Class
