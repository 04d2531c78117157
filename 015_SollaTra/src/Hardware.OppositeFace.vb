' Finds, for a selected planar face of a body, a matching opposite face and the vertex on it
' nearest to a stored origin point. It also switches suppression of part history features and
' builds face placement matrices. getOppositeFaceAndVertex reads m_cIZBody, m_lSelectedFace,
' m_iIdxSelectedFace and m_cFaceOriginPoint, and writes m_iOppositeFace and m_iOppositeVertex;
' those outputs are set only on the path that returns True. A SetFeaturesSuppressedState(True)
' call marks the features it suppresses, and a later call with False unsuppresses only marked
' ones. GetFaceRotationMtrx builds a local matrix that GetGlobalFaceRotationMtrx combines with the
' part's sizebox-to-parent transform.
#Region "Imports"

Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Win32

#End Region

Partial Public Class Hardware

#Region "Private Declarations - 2.0"

    ' The fields of this block are declared once, in Hardware.vb.

    Private Function getOppositeFaceAndVertex() As Boolean

        ' The result stays False on every early exit and becomes True only once a vertex has been
        ' recorded.
        getOppositeFaceAndVertex = False

        '-----------------------------------------------------------------------
        'dichiarazioni

        Dim indexes As Object
        Dim i As Integer
        Dim body As interop.ValvaVik.IZBodyFace
        Dim mathpoint As interop.ValvaVik.ZMathPoint = Nothing
        Dim mathvector As interop.ValvaVik.ZMathVector = Nothing
        Dim faceNormal As interop.ValvaVik.ZMathVector = Nothing
        Dim boundingbox As Object
        Dim NewFaceInternalDz As Double
        Dim SelectedFaceInternalDz As Double
        ' refValue starts at a very large distance, so the first measured vertex always replaces
        ' it. It is kept across all candidate faces, so the final choice is the nearest vertex
        ' over every matching face, not the nearest per face.
        Dim refValue As Double = 999999999999.0
        Dim faceNormalPointer As New ICAOCommon.ICVector4d
        Dim testFaceNormalPointer As New ICAOCommon.ICVector4d

        If m_cIZBody Is Nothing Then Exit Function

        '-----------------------------------------------------------------------
        'acquisisce dati geometrici di riferimento sulla faccia selezionata

        If m_lSelectedFace > 0 Then

            body = m_cIZBody
            Dim vbody = CType(CObj(m_cIZBody), interop.ValvaVik.IZBodyVertex)
            indexes = m_cIZBody.GetFaceIds()

            ' m_iIdxSelectedFace is a position in the face-id array, not a face id. A position
            ' past the end returns False.
            If m_iIdxSelectedFace > UBound(indexes) Then Exit Function

            ' Only a planar selected face is processed; any other surface type leaves the result
            ' False.
            If body(indexes(m_iIdxSelectedFace)) = interop.ValvaVik.eZSurfaceType.Z_SURFACE_PLANE Then

                'dimensioni verticali o spessore pannello
                boundingbox = body.GetFaceBoundingBox(indexes(m_iIdxSelectedFace))
                ' The size key of a face is the distance between the two corners held in its
                ' bounding box array (elements 0-2 and 3-5). Only faces with the same key become
                ' candidates.
                SelectedFaceInternalDz = Utils.GetPointDistance(boundingbox(0), boundingbox(1), boundingbox(2), boundingbox(3), boundingbox(4), boundingbox(5))

                'acquisisce vettore normale uscente dalla faccia selezionata
                body.GetFaceMidInfo(
                        indexes(m_iIdxSelectedFace),
                        mathpoint,
                        mathvector)

                ' The selected face's mid-point normal is kept here for the colinearity test
                ' against each candidate.
                faceNormalPointer.SetPosition(mathvector.X, mathvector.Y, mathvector.Z)

                'ciclo di ricerca della faccia opposta
                For i = 0 To UBound(indexes)

                    ' The selected face is skipped so it cannot match itself.
                    If i <> m_iIdxSelectedFace Then

                        'dimensioni verticali o spessore pannello
                        boundingbox = body.GetFaceBoundingBox(indexes(i))
                        NewFaceInternalDz = Utils.GetPointDistance(boundingbox(0), boundingbox(1), boundingbox(2), boundingbox(3), boundingbox(4), boundingbox(5))

                        'verifica congruenza dimensioni: a parte la duplicazione di
                        'facce al confine di fresature complesse, nessun'altra faccia
                        'può avere lo stesso spessore di quella dalla quale i distacchi
                        'sono calcolati
                        If Abs((NewFaceInternalDz * 1000) - (SelectedFaceInternalDz * 1000)) < 0.001 Then

                            ' mathpoint and faceNormal are overwritten with the candidate's own
                            ' mid-point data.
                            body.GetFaceMidInfo(
                                        indexes(i),
                                        mathpoint,
                                        faceNormal)

                            testFaceNormalPointer.SetPosition(faceNormal.X, faceNormal.Y, faceNormal.Z)

                            ' Only candidates whose normal GetColinearStatus reports as colinear
                            ' with the selected normal go on to the vertex search.
                            If faceNormalPointer.GetColinearStatus(testFaceNormalPointer) = ICAOCommon.ICVector4d.ICColinearStatus.egcsColinear Then

                                ' verifica eventuale collinearità delle normali

                                '---------------------------------------------------------------------------------------------------------
                                'bonifica distanze pointa la faccia che meglio soddisfa il crecandola tra le eventuali facce collineari
                                '---------------------------------------------------------------------------------------------------------

                                Dim FaceOrigin As New ICAOCommon.ICVector4d
                                Dim FaceNormalLine As New ICAOCommon.ICVector4d
                                Dim N_pointa_O As New ICAOCommon.ICVector4d

                                FaceOrigin.X = faceNormal.X
                                FaceOrigin.Y = faceNormal.Y
                                FaceOrigin.Z = faceNormal.Z
                                FaceNormalLine.X = mathpoint.X * 1000
                                FaceNormalLine.Y = mathpoint.Y * 1000
                                FaceNormalLine.Z = mathpoint.Z * 1000
                                N_pointa_O.X = FaceNormalLine.X
                                N_pointa_O.Y = FaceNormalLine.Y
                                N_pointa_O.Z = FaceNormalLine.Z

                                N_pointa_O.MoveAlongVector(FaceOrigin, 1 * 1)

                                ' Vertex ids come from GetExternalVertex for the candidate face.
                                ' Their positions are read through the IZBodyVertex view of the
                                ' same body.
                                Dim vertexIds As Object = GetExternalVertex(body, indexes(i))
                                Dim objvbody As interop.ValvaVik.IZBodyVertex = CType(CObj(m_cIZBody), interop.ValvaVik.IZBodyVertex)

                                Dim c As Integer
                                Dim faceX As Double
                                Dim faceY As Double
                                Dim faceZ As Double

                                For c = 0 To vertexIds.length - 1

                                    Dim tmpPos = objvbody.GetPosition(CLng(vertexIds(c)))

                                    ' Positions are scaled by 1000 before being measured against
                                    ' m_cFaceOriginPoint, which is used unscaled.
                                    faceX = tmpPos(0) * 1000
                                    faceY = tmpPos(1) * 1000
                                    faceZ = tmpPos(2) * 1000

                                    NewFaceInternalDz = Utils.GetPointDistance(faceX, faceY, faceZ, m_cFaceOriginPoint.X, m_cFaceOriginPoint.Y, m_cFaceOriginPoint.Z)

                                    ' The comparison is strict, so on equal distances the first
                                    ' vertex found is kept.
                                    If NewFaceInternalDz < refValue Then

                                        refValue = NewFaceInternalDz
                                        ' m_iOppositeVertex stores the position c within
                                        ' vertexIds, not the vertex id. Likewise, m_iOppositeFace
                                        ' stores the position i within indexes.
                                        m_iOppositeVertex = c
                                        ' salvataggio indice della faccia opposta
                                        m_iOppositeFace = i
                                        getOppositeFaceAndVertex = True

                                    End If

                                Next

                            End If

                        End If

                    End If

                Next 'indexes

            End If

        End If

    End Function 'getOppositeFaceAndVertex

    Private Sub SetFeaturesSuppressedState(ByVal bState As Boolean)

        ' A zero index is treated as unset and becomes 2, which matches the history loops that
        ' skip shape 1.
        If m_iFeaturesIdx = 0 Then m_iFeaturesIdx = 2

#If DEBUG Then
        Debug.Print("--------- Soppressione di " & m_objTShapePart.instanceshape.name)
#End If

        Dim iFeatIdx As Integer

        Dim iFeatCount As Integer
        Dim obj As Object

        If Not m_objTShapePart Is Nothing Then

            ' History items and shapes are 1-based, and each loop starts at 2, so the first shape
            ' is never touched.
            If m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Count > 0 Then

                iFeatCount = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

                For iFeatIdx = 2 To iFeatCount

                    obj = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iFeatIdx)

                    ' Only features that Utils.IsIShapeAnJalsarioFeatures accepts are switched
                    ' here.
                    If Utils.IsIShapeAnJalsarioFeatures(obj) Then obj.Suppressed = bState

                Next

            End If

        End If

        ' On True, features from m_iFeaturesIdx onward that are still unsuppressed get variable
        ' 1985 set to 1 and are then suppressed. Features already suppressed, including those the
        ' loop above just suppressed, stay unmarked.
        If bState Then
            ' se vado a soppimere delle features io vado a fare uun'unsupress verso le feature che sono a valle della linea del snoozing
            For iFeatIdx = m_iFeaturesIdx To m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

                Dim tmpObj = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iFeatIdx)

                ' The first variable component is reused, or one is added, so that the marker can
                ' always be written.
                If tmpObj.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    obj = tmpObj.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                Else
                    obj = tmpObj.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
                End If

                If tmpObj.Suppressed = False Then
                    obj.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1985).value = 1
                    tmpObj.Suppressed = bState
                End If

            Next


            'cerchiamo per tutto il model tree la feature finale okenothw e noi gli aggiorniamo lo stato d' uppressione
            Dim iFeatCount1 As Integer

            iFeatCount1 = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

            For iFeatIdx1 As Integer = 2 To iFeatCount1

                Dim obj1 = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iFeatIdx1)

                Dim name As String = obj1.name
                ' The name match is case-insensitive, and matching features are suppressed
                ' regardless of their index or marker.
                If name.ToLower.Contains("okenothw") Then
                    obj1.Suppressed = bState
                End If

            Next

        Else
            'unsuppressed tutti gli elementi e aggiornamento dello stato d' uppressione della feature finale okenothw

            Dim iFeatCount1 As Integer

            iFeatCount1 = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

            For iFeatIdx1 As Integer = 2 To iFeatCount1

                Dim tmpObj1 = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iFeatIdx1)

                Dim obj1 As Object

                If tmpObj1.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

                    obj1 = tmpObj1.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                    ' Only marked features are reset to 0 and unsuppressed. For example, a feature
                    ' at index 3 that was unsuppressed before a True call gets marker 1; the False
                    ' call sees 1 > 0, writes 0 and unsuppresses it. A feature that was already
                    ' suppressed, or that has no variable component, is left as it is.
                    If obj1.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1985).value > 0 Then
                        obj1.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1985).value = 0   ' questo è il valore di default nei Corpi per non unsuppressed 
                        tmpObj1.Suppressed = False
                    End If

                End If

                Dim name As String = tmpObj1.name
                If name.ToLower.Contains("okenothw") Then
                    ' Features whose name contains this text are unsuppressed without any marker
                    ' check.
                    tmpObj1.Suppressed = False
                End If

            Next

        End If

        ' The page is updated once, after all suppression changes have been made.
        m_objTShapePart.instanceshape.Page.Update()

    End Sub  'SetFeaturesSuppressedState

    ''' <summary>
    ''' Builds the transform that carries the origin and the Z axis onto the face centre (dx, dy,
    ''' dz) and the face normal (nX, nY, nZ).
    ''' </summary>
    Private Function GetFaceRotationMtrx(ByVal dx As Double,
                                         ByVal dy As Double,
                                         ByVal dz As Double,
                                         ByVal nX As Double,
                                         ByVal nY As Double,
                                         ByVal nZ As Double) As ICAOCommon.ICMatrix4d

        Dim faceCenter As New ICAOCommon.ICVector4d
        faceCenter.SetPosition(dx, dy, dz)
        Dim faceNormal As New ICAOCommon.ICVector4d
        faceNormal.SetPosition(nX, nY, nZ)
        ' The normal is normalized, so its input length does not change the resulting transform.
        faceNormal.Normalize()
        Dim sysZAxis As New ICAOCommon.ICVector4d
        sysZAxis.SetPosition(0, 0, 1)
        Dim sysOrigin As New ICAOCommon.ICVector4d
        sysOrigin.SetPosition(0, 0, 0)

        Dim localMtrx As New ICAOCommon.ICMatrix4d
        localMtrx.SetRotationFromPtAndVecToPtAndVec(sysOrigin, sysZAxis, faceCenter, faceNormal)

        Return localMtrx

    End Function 'GetFaceRotationMtrx

    ''' <summary>
    ''' Combines a face's local matrix with the sizebox-to-parent transform of objShapePart, wrapped
    ''' in an ICShape.
    ''' </summary>
    Private Function GetGlobalFaceRotationMtrx(ByVal objShapePart As Object, ByVal cLocalMtrx As ICAOCommon.ICMatrix4d) As ICAOCommon.ICMatrix4d

        Dim shpHardware As New ICAOCommon.ICShape
        Dim globalMtrx As New ICAOCommon.ICMatrix4d
        shpHardware.Shape = objShapePart

        ' il metodo SizeboxToParentTransform da un errore se i pannelli sono proporzionali agli assi nell'esatta forma
        '   -dx  0 0 dx
        '    0 -dy 0 dy
        '    0  0 dz dz
        '    0  0 0  1
        ' tali da ridurre di un fattore 2 le dimensioni dell'oggetto
        'per questo caso io devo crearmi una Matrice locale che mi serve     

        Dim ma As ICAOCommon.ICMatrix4d

        ma = shpHardware.SizeboxToParentTransform

        ' Matrix products depend on operand order, so swapping cLocalMtrx and ma would give a
        ' different global transform.
        globalMtrx = cLocalMtrx.MultiplyByMatrix(ma)

        Return globalMtrx

    End Function 'GetGlobalFaceRotationMtrx

#End Region

End Class 'Hardware
