Option Strict Off
Option Explicit On
Imports ICAOCommon
Imports DordaTra
Imports System.Math

Partial Public Class Hardware


    'modifiche per il nesting
    'modifichiamo le dimensioni del drawer
    'cerchiamo nei childshape il body e lo sostituiamo

    Public Sub UpdateDrawer(ByVal objTDrawerAss)


        Dim l As Double
        Dim w As Double
        Dim h As Double
        Dim Shape As Object

        'shape del drawer originale
        Shape = objTDrawerAss.parent.instanceshape
        ' GetSizeboxDimension fills length, height, width in that order, while
        ' ReplaceBodyOfComposedDrawer below takes length, width, height.
        Utils.GetSizeboxDimension(Shape, l, h, w)
        ' Every child gets an equal share of the original drawer's length. Example: l=900 with 3
        ' child shapes gives 300 each.
        l = l / objTDrawerAss.ChildShapes.count

        For Each ch In objTDrawerAss.ChildShapes
            ' Only group shapes are resized. An exception on one child is swallowed, so the
            ' remaining children are still processed.
            If ch.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                Try
                    ReplaceBodyOfComposedDrawer(ch.InstanceShape, l, w, h)
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub

    Private Sub DisplayOriginShape()
        'if display origin
        Dim x, y, z As Double
        Dim rx, ry, rz, ar As Double
        If m_bDisplayOrigin Then
            If m_objOriginShape Is Nothing Then
                ' The origin marker is created once, sized from m_dblLArrow, and reused
                ' afterwards.
                m_objOriginShape = Utils.CreateOriginVertexShape(m_objTShapePart.instanceshape, m_dblLArrow / 4, m_dblLArrow)
            End If
            If Not m_objOriginShape Is Nothing Then
                m_cTransform.GetPosition(x, y, z)
                m_cTransform.GetRotation(rx, ry, rz, ar)
                'transform local to global#
                TransformLocalPosToGlobal(x, y, z)
                Utils.SetShapePosition(m_objOriginShape, x, y, z)
                ' The marker takes its rotation from the stored face rotation, not from the
                ' transform read just above.
                Utils.SetShapeRotation(m_objOriginShape, m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)
                If m_bNormalReversed Then
                    m_objOriginShape.rotate(EyePositionAndAnchorComponentVariables.triX, PI)
                End If

                m_objOriginShape.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' gira il particolare in modo che una coppia di spigoli siano paralleli ad un vertice
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TurnZOriginRespectVertex(ByVal iIdx As Integer, ByVal iIDxFace As Integer) As Double


        Dim angRot As Double

        Dim x0, y0, z0 As Double
        Dim x1, y1, z1 As Double
        Dim x2, y2, z2 As Double
        Dim x3, y3, z3 As Double
        Dim ang, ang1, ang2 As Double
        Dim bOldDisplay As Boolean

        bOldDisplay = m_bDisplayOrigin
        ' Origin display is switched off while the loop rotates the origin, then restored with a
        ' single redraw at the end.
        m_bDisplayOrigin = False

        Dim cVec1asse1 As ICVector4d
        Dim cVec2asse1 As ICVector4d
        Dim cVec1asse2 As ICVector4d
        Dim cVec2asse2 As ICVector4d
        Dim cTrans1 As ICTransform
        Dim j As Integer

        Dim dist As Double

        Dim dFact As Integer

        ' Same vertex scaling as in calcLengtRespectAxes: 1000, or 10 for ACIS parts.
        dFact = 1000
        If m_objTShapePart.instanceshape.kerneltype = EyeShapeKernelTypes.triACIS Then
            dFact = 10
        End If
        j = 1
        'per 4 volte giro ripetutamente una serie di get position sullo stesso bodyvertex e rifaccio get position altrimenti mi da problemi o non calcola correttamente
        Do While 1
            m_cTransform.GetPosition(x0, y0, z0)
            'transform local to global#
            TransformLocalPosToGlobal(x0, y0, z0)

            'retrieve vector of the specified axis
            cTrans1 = New ICTransform
            cTrans1.InheritTransform(m_cTransform)
            ' A point shifted 10 units along local X, minus the origin, gives the global direction
            ' of local X. It is normalized so AngleBetween compares unit vectors.
            cTrans1.ShiftLocal(10, 0, 0)

            'recupero posizione estremo per vettore punto 0 e asse x
            cTrans1.GetPosition(x1, y1, z1)
            'transform local to global#
            TransformLocalPosToGlobal(x1, y1, z1)
            'calc distance where vector ends
            dist = Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2 + (z1 - z0) ^ 2)

            cVec1asse1 = New ICVector4d
            cVec2asse1 = New ICVector4d

            x1 = (x1 - x0) / dist
            y1 = (y1 - y0) / dist
            z1 = (z1 - z0) / dist
            cVec1asse1.X = x1
            cVec1asse1.Y = y1
            cVec1asse1.Z = z1
            'retrieve vector of the specified axis
            cTrans1 = New ICTransform
            cTrans1.InheritTransform(m_cTransform)
            cTrans1.ShiftLocal(0, 10, 0)

            'recupero posizione estremo per vettore punto 0 e asse y
            cTrans1.GetPosition(x1, y1, z1)
            'transform local to global#
            TransformLocalPosToGlobal(x1, y1, z1)
            'calc distance where vector ends
            dist = Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2 + (z1 - z0) ^ 2)

            'the same with the y axe
            cVec1asse2 = New ICVector4d
            cVec2asse2 = New ICVector4d

            x1 = (x1 - x0) / dist
            y1 = (y1 - y0) / dist
            z1 = (z1 - z0) / dist
            cVec1asse2.X = x1
            cVec1asse2.Y = y1
            cVec1asse2.Z = z1

            Dim iID As Long
            iID = m_cIZBody.GetFaceIds(iIDxFace)
            Dim objBFace As interop.ValvaVik.IZBodyFace = m_cIZBody
            'ottengo l'ID del bodyvertex corrispondente al v mo vertice della faccia
            Dim objExBVertex = GetExternalVertex(objBFace, iID)

            Dim objBodyVertex As interop.ValvaVik.IZBodyVertex = m_cIZBody
            Dim idVertex As Long
            If objExBVertex Is Nothing Then

            Else
                'Ottengo il vertice sucessivo poi r e q mi danno le coordinate
                If iIdx + 1 <= objExBVertex.length - 1 Then
                    idVertex = objExBVertex(iIdx + 1)
                    Dim cr = objBodyVertex.GetPosition(idVertex)
                    x2 = cr(0) * dFact
                    y2 = cr(1) * dFact
                    z2 = cr(2) * dFact
                Else
                    idVertex = objExBVertex(0)
                    Dim cr = objBodyVertex.GetPosition(idVertex)
                    x2 = cr(0) * dFact
                    y2 = cr(1) * dFact
                    z2 = cr(2) * dFact

                End If

                'transform local to global#
                TransformLocalPosToGlobal(x2, y2, z2)

                'vertice precedente
                If iIdx > 0 Then
                    idVertex = objExBVertex(iIdx - 1)
                    Dim cr2 = objBodyVertex.GetPosition(idVertex)
                    x3 = cr2(0) * dFact
                    y3 = cr2(1) * dFact
                    z3 = cr2(2) * dFact
                Else
                    idVertex = objExBVertex(objExBVertex.length - 1)
                    Dim cr2 = objBodyVertex.GetPosition(idVertex)
                    x3 = cr2(0) * dFact
                    y3 = cr2(1) * dFact
                    z3 = cr2(2) * dFact
                End If

                'transform local to global#
                TransformLocalPosToGlobal(x3, y3, z3)
            End If

            dist = Sqrt((x2 - x0) ^ 2 + (y2 - y0) ^ 2 + (z2 - z0) ^ 2)

            x2 = (x2 - x0) / dist
            y2 = (y2 - y0) / dist
            z2 = (z2 - z0) / dist
            cVec2asse1.X = x2
            cVec2asse1.Y = y2
            cVec2asse1.Z = z2


            'retrieve vector of the specified axis
            dist = Sqrt((x3 - x0) ^ 2 + (y3 - y0) ^ 2 + (z3 - z0) ^ 2)
            x3 = (x3 - x0) / dist
            y3 = (y3 - y0) / dist
            z3 = (z3 - z0) / dist

            cVec2asse2.X = x3
            cVec2asse2.Y = y3
            cVec2asse2.Z = z3

            ang1 = cVec1asse1.AngleBetween(cVec2asse1)
            ang2 = cVec1asse2.AngleBetween(cVec2asse2)

            ' Local Y is compared with the direction to the previous vertex after rounding to 3
            ' decimals. If it already lines up, only an opposite direction needs a 180° turn.
            If Round(ang2, 3) = 0 Then
                'no rotation is required for currently sel axe
                'but check colinearity
                If cVec1asse2.GetColinearStatus(cVec2asse2) = ICVector4d.ICColinearStatus.ICCVectorsOppositeColinear Then
                    angRot = 180
                    RotateActiveOrigin(180)
                End If
                Exit Do
            End If

            'check colinearity
            If ang1 = 0 And cVec1asse1.GetColinearStatus(cVec2asse1) = ICVector4d.ICColinearStatus.ICCVectorsOppositeColinear Then
                ang1 = 180
            End If
            angRot = ang1

            RotateActiveOrigin(ang1)

            ' The loop stops once X lines up (angle 0 or 180) or after 4 passes, since j starts at
            ' 1. The last angle applied is returned, or 0 if none.
            If Round(ang1, 4) = 0 Or ang1 = 180 Then
                Exit Do
            End If

            j = j + 1
            If j > 4 Then
                Exit Do
            End If
        Loop

        m_bDisplayOrigin = bOldDisplay
        DisplayOriginShape()

        Return angRot
    End Function

    ''' <summary>
    ''' gira il particolare in modo che un coppia di vertici siano paralleli ad uno spigolo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TurnZOriginRespectEdge() As Double


        Dim angRot As Double

        Dim x0, y0, z0 As Double
        Dim x1, y1, z1 As Double

        Dim zvato As Double
        Dim ang1 As Double

        'segno spigolo 
        Dim vPSpigN As ICVector4d  'punto 1 spigolo nuovo
        Dim vPSpigN2 As ICVector4d 'punto 2 spigolo nuovo
        Dim vSpigN As ICVector4d 'vettore di spigolo nuovo
        Dim mag As Double

        'partendo da quest'ultimo vettore, vado a calcolarmi l'angolo  per rototraslare la board al fine di rendere parallelo y axis con l'edge
        Dim vecOrigin As ICVector4d    'questo è il vettore che mi indica la direzione dell'asse y
        Dim ang As Double
        Dim vectemp As ICVector4d

        vPSpigN = getEdgePoint(m_iSelectedEdge, 0, 0)
        vPSpigN2 = getEdgePoint(m_iSelectedEdge, 2, 0)

        mag = Utils.GetPointDistance(vPSpigN.X, vPSpigN.Y, vPSpigN.Z, vPSpigN2.X, vPSpigN2.Y, vPSpigN2.Z)


        vSpigN = New ICVector4d
        vSpigN.X = (vPSpigN2.X - vPSpigN.X) / mag
        vSpigN.Y = (vPSpigN2.Y - vPSpigN.Y) / mag
        vSpigN.Z = (vPSpigN2.Z - vPSpigN.Z) / mag

        vecOrigin = New ICVector4d
        vectemp = New ICVector4d
        vecOrigin = m_cTransform.axisvector(EyeCIPositionAndAxisDirection.ICAxisDirectionY)

        'questo serve a stornre la trasformazione che gli veniva effettuata dalla rotazione vera, prima momentanea, su un apsic spagiale che passava per 0 globale
        'qui invece ruoto i vettori temporanei per annullarle Rotazione su baricentro

        Dim xr, yr, zr, angr As Double
        ' The part's own rotation is undone on the axis vector (-angr about the part's rotation
        ' axis), so the axis and the edge are compared in the same frame.
        Utils.GetShapeRotation(m_objTShapePart.instanceshape, xr, yr, zr, angr)
        vectemp.SetPosition(xr, yr, zr)
        vecOrigin.RotateAboutArbitraryAxis(vectemp, -angr)


        'calc existing angle
        ang1 = vecOrigin.AngleBetween(vSpigN)

        ' AngleBetween has no sign. The turn is first tried on a copy of the transform; if the
        ' axis still does not line up, the opposite sign is used on the real transform.
        If ang1 <> 0 Then
            'adding angle alrealdy applied to the turn X around local axe+new one requested
            Dim ctemp As ICTransform = New ICTransform
            ctemp.InheritTransform(m_cTransform)
            ctemp.RotateAboutLocalAxis(EyePositionAndAnchorComponentVariables.triZ, ang1)

            'rotate axe vector to be able to take the angle
            vecOrigin = ctemp.axisvector(EyeCIPositionAndAxisDirection.ICAxisDirectionY)
            vecOrigin.RotateAboutArbitraryAxis(vectemp, -angr)
            If Round(vecOrigin.AngleBetween(vSpigN), 3) <> 0 Then
                ang1 = -ang1
            End If

            m_cTransform.RotateAboutLocalAxis(EyePositionAndAnchorComponentVariables.triZ, ang1)

            ' The stored rotation is what DisplayOriginShape uses to orient the marker, so it must
            ' be read again after every turn of m_cTransform.
            m_cTransform.GetRotation(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)


            'recalc distance of vector axe Y with Over edge point
            m_cTransform.GetPosition(x0, y0, z0)
            ctemp = New ICTransform
            ctemp.InheritTransform(m_cTransform)
            ctemp.ShiftLocal(0, 10, 0)
            ctemp.GetPosition(x1, y1, z1)

            mag = Utils.GetPointDistance(x1, y1, z1, x0, y0, z0)


            vecOrigin.X = (x1 - x0) / mag
            vecOrigin.Y = (y1 - y0) / mag
            vecOrigin.Z = (z1 - z0) / mag
            vecOrigin.RotateAboutArbitraryAxis(vectemp, -angr)
        End If

        'next time check colinerity
        If vSpigN.GetColinearStatus(vecOrigin) = ICVector4d.ICColinearStatus.ICCVectorsOppositeColinear Then
            'In qusto caso devo girare ulteriormente di 180 gradi rispetto a z
            m_cTransform.RotateAboutLocalAxis(EyePositionAndAnchorComponentVariables.triZ, 180)
            ' The stored rotation is refreshed after the extra turn for the same reason.
            m_cTransform.GetRotation(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)
        End If

        Return angRot
    End Function

    Private Sub calcLengtRespectAxes(ByVal idx As Integer, ByVal iIDxFace As Integer)

        'misuro la dimensione di questo particolare rispetto alla sua vista andata, praticamente per capire se esce 
        'fuori dalla tavola

        Dim x0, y0, z0 As Double
        Dim x2, y2, z2 As Double
        Dim cVec1 As New ICVector4d
        Dim cVec2 As New ICVector4d

        Dim cVec2asse1 As ICVector4d
        Dim cVec2asse2 As ICVector4d


        Dim cTrans1 As ICTransform
        Dim j As Integer
        Dim x1, y1, z1 As Double
        Dim dist As Double
        Dim dFact As Integer

        ' Body vertex coordinates are scaled by 1000, or by 10 for ACIS-kernel parts, before they
        ' are compared with transform positions.
        dFact = 1000
        If m_objTShapePart.instanceshape.kerneltype = EyeShapeKernelTypes.triACIS Then
            dFact = 10
        End If

        'recupero posizione origine
        m_cTransform.GetPosition(x0, y0, z0)

        'recupero il vettore lungo l'asse x
        cTrans1 = New ICTransform
        cTrans1.InheritTransform(m_cTransform)
        cTrans1.ShiftLocal(10, 0, 0)

        'recupero posizione estremo per vettore punto 0 e asse x
        cTrans1.GetPosition(x1, y1, z1)

        'calcolo lunghezza vettore
        dist = Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2 + (z1 - z0) ^ 2)


        'normalizzo questo vettore
        cVec1.X = (x1 - x0) / dist
        cVec1.Y = (y1 - y0) / dist
        cVec1.Z = (z1 - z0) / dist

        cVec1.Normalize()

        m_dblLX = 0
        Dim arrId As Long()
        Dim iID As Long
        iID = m_cIZBody.GetFaceIds(iIDxFace)
        Dim objBFace As interop.ValvaVik.IZBodyFace = m_cIZBody
        'ottengo l'ID del bodyvertex corrispondente al v mo vertice della faccia
        Dim objExBVertex = GetExternalVertex(objBFace, iID)

        Dim objBodyVertex As interop.ValvaVik.IZBodyVertex = m_cIZBody

        Dim arrPoint

        ' The farthest face vertex that lies in the same direction as local +X gives the X length.
        ' Vertices behind the origin, at the origin itself (dist 0), or at index idx are ignored.
        ' Example: with the origin at one corner of a 600×400 face, LX=600 and LY=400.
        For j = 0 To objExBVertex.length - 1
            If j <> idx Then
                iID = objExBVertex(j)
                arrPoint = objBodyVertex.GetPosition(iID)
                x2 = arrPoint(0) * dFact
                y2 = arrPoint(1) * dFact
                z2 = arrPoint(2) * dFact
                dist = Sqrt((x2 - x0) ^ 2 + (y2 - y0) ^ 2 + (z2 - z0) ^ 2)

                If dist > 0 Then
                    'normalizzo secondo vettore
                    cVec2.X = (x2 - x0) / dist
                    cVec2.Y = (y2 - y0) / dist
                    cVec2.Z = (z2 - z0) / dist
                    If cVec1.GetColinearStatus(cVec2) = ICVector4d.ICColinearStatus.ICCVectorsSameDirColinear Then
                        If dist > m_dblLX Then
                            m_dblLX = dist
                        End If


                    End If

                End If
            End If
        Next

        cTrans1 = New ICTransform
        cTrans1.InheritTransform(m_cTransform)
        cTrans1.ShiftLocal(0, 10, 0)

        'recupero posizione estremo per vettore punto 0 e asse y
        cTrans1.GetPosition(x1, y1, z1)

        'calcolo lunghezza vettore
        dist = Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2 + (z1 - z0) ^ 2)


        'normalizzo questo vettore
        cVec1.X = (x1 - x0) / dist
        cVec1.Y = (y1 - y0) / dist
        cVec1.Z = (z1 - z0) / dist

        m_dblLY = 0
        For j = 0 To objExBVertex.length - 1
            'se ho passato l'indice di un edge non devo calcolare la dimensione tra i vertici di esso
            If j <> idx Then
                iID = objExBVertex(j)
                arrPoint = objBodyVertex.GetPosition(iID)
                x2 = arrPoint(0) * dFact
                y2 = arrPoint(1) * dFact
                z2 = arrPoint(2) * dFact
                dist = Sqrt((x2 - x0) ^ 2 + (y2 - y0) ^ 2 + (z2 - z0) ^ 2)
                If dist > 0 Then
                    'normalizzo secondo vettore
                    cVec2.X = (x2 - x0) / dist
                    cVec2.Y = (y2 - y0) / dist
                    cVec2.Z = (z2 - z0) / dist

                    If cVec1.GetColinearStatus(cVec2) = ICVector4d.ICColinearStatus.ICCVectorsSameDirColinear Then
                        If dist > m_dblLY Then
                            m_dblLY = dist

                        End If
                    End If
                End If
            End If
        Next

        If Not m_bOnEdit Then
            ' The reversed flag is reset only when not editing, because edit mode reads it to
            ' replay the earlier flip.
            m_bNormalReversed = False
            ' For version 16 and later the longer side ends up on local X: when the Y length is
            ' longer, the origin turns 90°, the two lengths swap, and the part is flipped 180°
            ' about local axis 1. Example: LX=400 and LY=600 become LX=600 and LY=400. Below
            ' version 16 the lengths stay as measured.
            If Not m_iVersion < 16 Then
                If m_dblLY > m_dblLX Then
                    RotateActiveOrigin(90)
                    m_iAxPlacementDir = 1 'indico quale asse locale è parallelo al lato corto del particolare
                    Dim temp = m_dblLY
                    m_dblLY = m_dblLX
                    m_dblLX = temp

                    ' DisplayOriginShape reads this flag to turn the origin marker by PI about X,
                    ' matching this 180° flip.
                    m_bNormalReversed = True
                    m_cTransform.RotateAboutLocalAxis(1, 180)
                    ' The local origin position is applied again after the rotations.
                    SetLocalOriginPosition(m_dblLocalX, m_dblLocalY, m_dblLocalZ)
                End If
            End If
        Else
            ' In edit mode the lengths are not compared again. The saved m_bNormalReversed replays
            ' the same turn, swap and flip, so a part opened for editing keeps the orientation it
            ' got when first placed.
            If Not (m_iVersion < 16) Then
                If m_bNormalReversed Then
                    RotateActiveOrigin(90)
                    Dim temp = m_dblLY
                    m_dblLY = m_dblLX
                    m_dblLX = temp
                    m_cTransform.RotateAboutLocalAxis(1, 180)
                    SetLocalOriginPosition(m_dblLocalX, m_dblLocalY, m_dblLocalZ)
                End If

            End If

        End If
        DisplayOriginShape()
    End Sub
End Class
