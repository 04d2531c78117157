' Collects panel shapes from a cabinet tree, places the current hardware on the face opposite the
' selected one, and picks the hardware configuration that fits a panel's length and thickness.
' Opposite-side placement temporarily swaps the selected face and vertex indices, the face
' rotation fields and the per-configuration rotations for opposite-side values. It then runs the
' normal placement and attribute steps, restores each swapped field and recomputes the original
' face transform. Both placement routines work on shared class state such as m_iIdxSelectedFace,
' m_cConfigurations, m_cIZBody and the face rotation vectors, so their restore phase must follow
' placement. Grid selection writes m_iIdxConfig as a side effect and reports the outcome as an
' integer.
Imports System.Collections
Imports interop.ICApiApp
Imports interop.ValvaVik
Imports ICAOCommon
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Serialization
Imports DordaTra

Partial Public Class Hardware

#Region "Dim"
#End Region

#Region "Private functions"

#Region "Belt function"
    ''' <summary>
    ''' Walks the cabinet's direct child shapes and asks GetTreeShapePanels for the panels inside
    ''' each one. It gathers every panel whose tsid differs from iIDOfSelectedPart, so the selected
    ''' part itself is left out. Child collections are indexed from 1, which the loop bounds match.
    ''' A cabinet with no children yields an empty list rather than Nothing.
    ''' </summary>
    Private Function getAllPanelsInTheCabinet(ByVal objTShapeCabinet As Object, ByVal iIDOfSelectedPart As Integer) As ArrayList

        getAllPanelsInTheCabinet = New ArrayList

        Dim iNumberOfPanels As Integer = objTShapeCabinet.childshapes.count
        Dim TShGrpPanelList As ArrayList
        Dim objTShParent As Object
        Dim i As Integer

        For i = 1 To iNumberOfPanels

            objTShParent = objTShapeCabinet.childshapes.item(i)

            TShGrpPanelList = GetTreeShapePanels(objTShParent)

            For j As Integer = 0 To TShGrpPanelList.Count - 1

                Dim t As Object = TShGrpPanelList(j)

                If (t.tsid <> iIDOfSelectedPart) Then

                    getAllPanelsInTheCabinet.Add(t)

                End If

            Next

            ' Clearing the per-child list does not touch the result, because its items were
            ' already added to the result list and GetTreeShapePanels returns a new list on each
            ' call.
            TShGrpPanelList.Clear()

        Next

    End Function

#Region "Belt function"
    ''' <summary>
    ''' Returns the direct children of a group shape whose first variable component is named
    ''' PROPanel or PROPanelXT, and it does not search below that one level. A shape that is not a
    ''' group, a Nothing child, or a child without variable components adds nothing, so the result
    ''' may be empty but is a new list on each call.
    ''' </summary>
    Private Function GetTreeShapePanels(ByVal objTreeShapeAssembly As Object) As ArrayList

        GetTreeShapePanels = New ArrayList

        Dim objTShCabinetPartList As ArrayList
        Dim objTShParent As Object
        Dim objTShPart As Object
        Dim iNumberOfChild As Integer
        Dim i As Integer

        If objTreeShapeAssembly.instanceshape.Type = EyeShapeTypes.triGroupShape Then
            'possibile gruppo

            iNumberOfChild = objTreeShapeAssembly.childshapes.count

            For i = 1 To iNumberOfChild

                'cerca fra tutti gli elementi quello selezionato

                objTShParent = objTreeShapeAssembly.childshapes.item(i)

                If Not objTShParent Is Nothing Then

                    If (objTShParent.instanceshape.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then

                        objTShPart = objTShParent.instanceshape.Components(EyeShapeComponentTypes.triVariable).Item(1)

                        ' Or evaluates both sides, so the name variable is read twice even when
                        ' the first comparison already matches.
                        If (objTShPart.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROPanel" Or objTShPart.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROPanelXT") Then

                            GetTreeShapePanels.Add(objTShParent)

                        End If

                    End If

                End If

            Next

        End If

    End Function

#End Region

#End Region

#Region "Place on opposite side"
    ''' <summary>
    ''' Places the hardware on the opposite face by making the opposite face and vertex current,
    ''' forcing one shared rotation onto every configuration and creating and placing a new
    ''' assembly. It then applies the attributes and puts the original selection, configurations and
    ''' face transform back.
    ''' </summary>
    Private Sub PlaceHWOnOppositeSide()

        ' Features stay suppressed through the whole swap and are re-enabled only as the last
        ' step, after the original face transform is active again.
        SetFeaturesSuppressedState(True)

        ' The expressions are captured before any state changes so they can be reapplied to the
        ' assembly created further down.
        Dim strParamExpressionX As String = GetParamExpression_X()
        Dim strParamExpressionY As String = GetParamExpression_Y()

        ' The previous assembly reference is dropped before the opposite face becomes current;
        ' CreateElementsAssembly assigns it again further down.
        m_objAssElements = Nothing

        'salva i dati attuali
        Dim iOSelectedFace As Integer = m_iIdxSelectedFace
        Dim iOSelectedVertex As Integer = m_iIdxSelectedVertex
        ' From here until the restore phase, anything that reads m_iIdxSelectedFace or
        ' m_iIdxSelectedVertex sees the opposite face and vertex.
        m_iIdxSelectedFace = m_iOppositeFace
        m_iIdxSelectedVertex = m_iOppositeVertex

        ' Origin and arrow display are turned off for the swap and set back to True in the restore
        ' phase, whatever their earlier value was.
        m_bDisplayOrigin = False
        m_bDisplayArrow = False

        Dim cElementHW As IZElement = Utils.XformShapeToIZElement(m_objTShapePart.InstanceShape)

        Dim cIZPart As IZPart = cElementHW

        'Ottengo il body
        m_cIZBody = cIZPart.GetBody(True)

        Dim cIZFaceBody As IZBodyFace = m_cIZBody
        ' objFaceIDs is fetched once from this body and indexed again in the restore phase with
        ' the original face index.
        Dim objFaceIDs As Object = m_cIZBody.GetFaceIds()
        Dim cMidPoint As ZMathPoint = Nothing
        Dim cMidNormal As ZMathVector = Nothing
        'Ottengo la faccia selezionata
        cIZFaceBody.GetFaceMidInfo(objFaceIDs(m_iOppositeFace), cMidPoint, cMidNormal)

        Dim cMtrxRotFace As ICMatrix4d
        Dim cMtrxPartRotFace As ICMatrix4d
        'Calcola la matrice di rotazione della faccia rispetto al suo centro e normale
        cMtrxRotFace = GetFaceRotationMtrx(cMidPoint.X, cMidPoint.Y, cMidPoint.Z, cMidNormal.X, cMidNormal.Y, cMidNormal.Z)
        ' The face rotation, and the part's global rotation below, are kept in class fields as an
        ' axis vector plus an angle rather than as matrices.
        cMtrxRotFace.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)
        'Calcola la matrice di rotazione della parte rispettto al sistema di riferimento globale partendo dalla vecchia rotazione e dalla nuova
        cMtrxPartRotFace = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cMtrxRotFace)
        cMtrxPartRotFace.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

        ' The opposite vertex on the opposite face becomes the active transform only after both
        ' rotations have been stored.
        SetActiveTransformOnVertex(m_iOppositeVertex, m_iOppositeFace)

        Dim objConfigs As New ArrayList
        ' ArrayList.Clone is shallow, so objConfigs holds the same HWConfiguration objects. The
        ' SetRotation calls below would change those copies too, which is why the rotations are
        ' also saved by value in objSavedRotations.
        objConfigs = m_cConfigurations.Clone  'salvo la situazione attuale

        ' The first configuration's rotation is the source for all of them, so m_cConfigurations
        ' needs at least one entry here.
        Dim c4d As HWConfiguration = m_cConfigurations(0)

        Dim cRotationM As New ICMatrix4d
        Dim cVect As New ICVector4d
        cVect.SetPosition(c4d.RotationX, c4d.RotationY, c4d.RotationZ)
        ' The axis and angle are turned into a matrix and read back, so every configuration
        ' receives the rotation in the form the matrix reports it.
        cRotationM.SetRotationAboutArbitraryAxis(cVect, c4d.AngleRotation, False)

        Dim dAngle As Double
        cRotationM.GetVectorAxisAndAngle(cVect, dAngle)

        Dim objSavedRotations As New ArrayList
        ' Each configuration's original {X, Y, Z, angle} is stored in list order before being
        ' overwritten, so index i in objSavedRotations matches index i in the restored list.
        For i As Integer = 0 To m_cConfigurations.Count - 1
            c4d = CType(m_cConfigurations(i), HWConfiguration)
            objSavedRotations.Add(New Double() {c4d.RotationX, c4d.RotationY, c4d.RotationZ, c4d.AngleRotation})
            c4d.SetRotation(cVect.X, cVect.Y, cVect.Z, dAngle)
        Next

        ' The assembly is built only after the face, vertex and rotations have been swapped, so it
        ' is created for the opposite side.
        m_objAssElements = Utils.CreateElementsAssembly(m_objTShapePart.instanceshape)

        m_cIZAssElements = Utils.XformShapeToIZElement(m_objAssElements)

        'Rimetto le espressioni originali
        SetParamExpression_X(strParamExpressionX)
        SetParamExpression_Y(strParamExpressionY)

        ' Mirroring is requested only when m_bApplyMirror is set, and it is reset to False after
        ' the attributes are applied, so it affects just this placement.
        If m_bApplyMirror Then m_bMirrorTheComponent = True

        ' Drilling during this placement follows m_bApplyDrills.
        PlaceHWComponents(0, True, m_bApplyDrills, 0)

        'Attributi al componente
        SetHWAssemblyPosition()
        ' The attributes and edit behaviour are applied while m_cIZAssElements still refers to the
        ' opposite-side assembly.
        SetAttributesToHWAssembly(m_cIZAssElements)
        SetAttributesToPart()
        '11.03.2014
        SetEditBehaviorToAssembly()

        m_bMirrorTheComponent = False
        m_objAssElements = Nothing

        'ripristina i valori 
        m_bDisplayOrigin = True
        m_bDisplayArrow = True
        m_iIdxSelectedFace = iOSelectedFace
        m_iIdxSelectedVertex = iOSelectedVertex

        ' Clear empties only the current list; objConfigs still holds the configuration objects,
        ' and a new shallow clone of it becomes m_cConfigurations.
        m_cConfigurations.Clear()
        m_cConfigurations = objConfigs.Clone()
        objConfigs.Clear()
        objConfigs = Nothing
        ' Rotations are written back by index onto the restored objects, undoing the forced
        ' rotation. This relies on the list having the same order and count as when the rotations
        ' were saved.
        For i As Integer = 0 To objSavedRotations.Count - 1
            Dim dRot As Double() = CType(objSavedRotations(i), Double())
            CType(m_cConfigurations(i), HWConfiguration).SetRotation(dRot(0), dRot(1), dRot(2), dRot(3))
        Next

        'Ottengo il body
        m_cIZBody = cIZPart.GetBody(True)

        ' After placement the body is fetched again and the original face's midpoint and normal
        ' are recomputed, so the rotation fields describe the original face before its vertex
        ' transform is reactivated.
        cIZFaceBody = m_cIZBody
        'Ottengo la faccia originale
        cIZFaceBody.GetFaceMidInfo(objFaceIDs(m_iIdxSelectedFace), cMidPoint, cMidNormal)

        'Calcola la matrice di rotazione della faccia rispetto al suo centro e normale
        cMtrxRotFace = GetFaceRotationMtrx(cMidPoint.X, cMidPoint.Y, cMidPoint.Z, cMidNormal.X, cMidNormal.Y, cMidNormal.Z)
        'Calcola la matrice di rotazione della parte rispettto al sistema di riferimento globale partendo dalla vecchia rotazione e dalla nuova
        cMtrxPartRotFace = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cMtrxRotFace)

        cMtrxRotFace.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)
        cMtrxPartRotFace.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

        SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)

        SetFeaturesSuppressedState(False)

    End Sub
    ''' <summary>
    ''' Uses the same swap, place and restore flow as PlaceHWOnOppositeSide, with these differences.
    ''' It reads the normal of the current assembly before clearing it and exchanges m_dblLocalX and
    ''' m_dblLocalY for the duration. It does not save per-configuration rotations, create a new
    ''' assembly or set mirroring.
    ''' </summary>
    Private Sub PlaceHWOnOppositeSideOLD()

        Dim strParamExpressionX As String = GetParamExpression_X()
        Dim strParamExpressionY As String = GetParamExpression_Y()

        'Get the normal
        Dim dNX As Double
        Dim dNY As Double
        Dim dNZ As Double
        ' m_objAssElements must still be set at this point, because getnormal is called on it
        ' before it is cleared.
        m_objAssElements.getnormal(dNX, dNY, dNZ)

        m_objAssElements = Nothing

        'salva i dati attuali
        Dim iOSelectedFace As Integer = m_iIdxSelectedFace
        Dim iOSelectedVertex As Integer = m_iIdxSelectedVertex
        m_iIdxSelectedFace = m_iOppositeFace
        m_iIdxSelectedVertex = m_iOppositeVertex

        m_bDisplayOrigin = False
        m_bDisplayArrow = False

        SetFeaturesSuppressedState(True)

        ' Local X and Y are exchanged here and exchanged again in the restore phase, so X=10, Y=4
        ' becomes X=4, Y=10 and then returns to X=10, Y=4.
        Dim dblValueX As Double = m_dblLocalX
        m_dblLocalX = m_dblLocalY
        m_dblLocalY = dblValueX

        Dim cElementHW As IZElement = Utils.XformShapeToIZElement(m_objTShapePart.InstanceShape)

        Dim cIZPart As IZPart = cElementHW

        'Ottengo il body
        m_cIZBody = cIZPart.GetBody(True)

        Dim cIZFaceBody As IZBodyFace = m_cIZBody
        Dim objFaceIDs As Object = m_cIZBody.GetFaceIds()
        Dim cMidPoint As ZMathPoint = Nothing
        Dim cMidNormal As ZMathVector = Nothing
        'Ottengo la faccia selezionata
        cIZFaceBody.GetFaceMidInfo(objFaceIDs(m_iOppositeFace), cMidPoint, cMidNormal)

        Dim cMtrxRotFace As ICMatrix4d
        Dim cMtrxPartRotFace As ICMatrix4d
        'Calcola la matrice di rotazione della faccia rispetto al suo centro e normale
        cMtrxRotFace = GetFaceRotationMtrx(cMidPoint.X, cMidPoint.Y, cMidPoint.Z, cMidNormal.X, cMidNormal.Y, cMidNormal.Z)
        cMtrxRotFace.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)
        'Calcola la matrice di rotazione della parte rispettto al sistema di riferimento globale partendo dalla vecchia rotazione e dalla nuova
        cMtrxPartRotFace = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cMtrxRotFace)
        cMtrxPartRotFace.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

        SetActiveTransformOnVertex(m_iOppositeVertex, m_iOppositeFace)

        Dim objConfigs As New ArrayList
        ' objConfigs holds the same configuration objects in the same order, so the list can be
        ' rebuilt from it after placement.
        objConfigs = m_cConfigurations.Clone  'salvo la situazione attuale

        Dim c4d As HWConfiguration = m_cConfigurations(0)

        Dim cRotationM As New ICMatrix4d
        Dim cVect As New ICVector4d
        cVect.SetPosition(c4d.RotationX, c4d.RotationY, c4d.RotationZ)
        cRotationM.SetRotationAboutArbitraryAxis(cVect, c4d.AngleRotation, False)

        Dim dAngle As Double
        cRotationM.GetVectorAxisAndAngle(cVect, dAngle)

        For i As Integer = 0 To m_cConfigurations.Count - 1
            c4d = CType(m_cConfigurations(i), HWConfiguration)
            c4d.SetRotation(cVect.X, cVect.Y, cVect.Z, dAngle)
        Next

        PlaceHWComponents(0, True, m_bApplyDrills, 0)

        'Rimetto le espressioni originali
        SetParamExpression_Y(strParamExpressionX)
        SetParamExpression_X(strParamExpressionY)

        'Attributi al componente
        SetHWAssemblyPosition()
        SetAttributesToHWAssembly(m_cIZAssElements)
        SetAttributesToPart()
        '11.03.2014
        SetEditBehaviorToAssembly()

        SetFeaturesSuppressedState(True)

        m_objAssElements = Nothing

        'ripristina i valori 
        m_bDisplayOrigin = True
        m_bDisplayArrow = True
        m_iIdxSelectedFace = iOSelectedFace
        m_iIdxSelectedVertex = iOSelectedVertex
        'Parte inclinata, ripristina valori originali
        dblValueX = m_dblLocalX
        m_dblLocalX = m_dblLocalY
        m_dblLocalY = dblValueX

        m_cConfigurations.Clear()
        m_cConfigurations = objConfigs.Clone()
        objConfigs.Clear()
        objConfigs = Nothing

        'Ottengo il body
        m_cIZBody = cIZPart.GetBody(True)

        cIZFaceBody = m_cIZBody
        'Ottengo la faccia originale
        cIZFaceBody.GetFaceMidInfo(objFaceIDs(m_iIdxSelectedFace), cMidPoint, cMidNormal)

        'Calcola la matrice di rotazione della faccia rispetto al suo centro e normale
        cMtrxRotFace = GetFaceRotationMtrx(cMidPoint.X, cMidPoint.Y, cMidPoint.Z, cMidNormal.X, cMidNormal.Y, cMidNormal.Z)
        'Calcola la matrice di rotazione della parte rispettto al sistema di riferimento globale partendo dalla vecchia rotazione e dalla nuova
        cMtrxPartRotFace = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cMtrxRotFace)

        cMtrxRotFace.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)
        cMtrxPartRotFace.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

        SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)

        SetFeaturesSuppressedState(False)

    End Sub

    ''' <summary>
    ''' Combines pMatrix with a diagonal reflection that negates one axis while keeping the
    ''' homogeneous entry at 1. Mode 1 flips Y, mode 2 flips X and mode 3 flips Z.
    ''' </summary>
    Private Sub mirrorTheMatrix(ByRef pMatrix As ICMatrix4d, ByVal iMode As Long)

        Dim cMirrorMtrx As New ICMatrix4d
        ' Zero clears every entry, so only the four diagonal values set by the chosen mode are
        ' non-zero.
        cMirrorMtrx.Zero()

        Select Case iMode
            Case 1
                cMirrorMtrx.Value(0, 0) = 1
                cMirrorMtrx.Value(1, 1) = -1
                cMirrorMtrx.Value(2, 2) = 1
                cMirrorMtrx.Value(3, 3) = 1
            Case 2
                cMirrorMtrx.Value(0, 0) = -1
                cMirrorMtrx.Value(1, 1) = 1
                cMirrorMtrx.Value(2, 2) = 1
                cMirrorMtrx.Value(3, 3) = 1
            Case 3
                cMirrorMtrx.Value(0, 0) = 1
                cMirrorMtrx.Value(1, 1) = 1
                cMirrorMtrx.Value(2, 2) = -1
                cMirrorMtrx.Value(3, 3) = 1
            Case Else
        End Select

        pMatrix.MultiplySelfByMatrix(cMirrorMtrx)

    End Sub
#End Region

#Region "Grid"
    ''' <summary>
    ''' Picks a configuration for the hardware length along the placement direction, stores its
    ''' index in m_iIdxConfig and returns 0 at the first match in list order. A configuration
    ''' matches when the rounded length is at most its Length and either its Thickness is 0 or the
    ''' rounded panel thickness is at most that Thickness. With no match, the result comes from the
    ''' last configuration checked: 1 if the length was too long, 2 if the panel was too thick. For
    ''' example, length 500 against Length 450, then Length 600 with Thickness 18 and a 19 panel,
    ''' then Length 600 with Thickness 0, selects index 2.
    ''' </summary>
    Public Function VerifyGridConfigurations() As Integer
        'ritorna 0 se tutto è OK
        'ritorna 1 se tutte le misure ecedono la soglia
        ' >0 e valori interi

        If m_objTShapePart Is Nothing Then Exit Function

        ' The panel thickness is only compared for configurations whose Thickness is non-zero.
        Dim dblThickness As Double = Utils.GetPanelValue_S(m_objTShapePart.InstanceShape)

        'lato della griglia
        Dim dblHWLen As Double = 0.0#
        ' m_iAxPlacementDir equal to 1 selects m_dblLX as the length to match; any other value
        ' uses m_dblLY.
        If m_iAxPlacementDir = 1 Then
            dblHWLen = m_dblLX
        Else
            dblHWLen = m_dblLY
        End If

        Dim dDeltaS As Double = 9999999999999.0

        Dim dDeltaToSmaller As Double = 9999999999999.0

        Dim oConf As HWConfiguration = Nothing
        For i As Integer = 0 To m_cConfigurations.Count - 1
            'Ciclo tutte e trovo la misura immediatamente sopra
            oConf = CType(m_cConfigurations(i), HWConfiguration)
            ' Rounding to 4 decimals stops a tiny floating-point excess, such as 500.00004, from
            ' failing against a Length of 500.
            If Math.Round(dblHWLen, 4) <= oConf.Length Then
                If Math.Abs(Math.Round(dblHWLen, 4) - oConf.Length) <= dDeltaS Then
                    If oConf.Thickness = 0 Then
                        m_iIdxConfig = i
                        dDeltaS = Math.Abs(Math.Round(dblHWLen, 4) - oConf.Length)
                        Return 0
                    Else
                        VerifyGridConfigurations = 2
                        If Math.Round(dblThickness, 4) <= oConf.Thickness Then

                            If Math.Round(dblThickness, 4) - oConf.Thickness < dDeltaToSmaller Then
                                m_iIdxConfig = i
                                dDeltaS = Math.Round(dblHWLen, 4) - oConf.Length
                                dDeltaToSmaller = Math.Round(dblThickness, 4) - oConf.Thickness
                                Return 0
                            End If

                        End If
                    End If
                Else
                    VerifyGridConfigurations = 1
                End If
            Else
                VerifyGridConfigurations = 1
            End If
        Next


    End Function
    ''' <summary>
    ''' Returns the smallest margin by which a positive configuration Thickness meets or exceeds the
    ''' panel thickness rounded to 4 decimals. Configurations with Thickness 0 or less, or thinner
    ''' than the panel, are ignored. If none qualifies, the 9999999999999 starting value is
    ''' returned. Example: 18.00001 rounds to 18, and Thicknesses 0, 16, 19 and 22 give 1.
    ''' </summary>
    Private Function GetMinDeltaS(ByVal dblThickness As Double) As Double

        Dim dDeltaS As Double = 9999999999999.0

        Dim oConf As HWConfiguration = Nothing
        For i As Integer = 0 To m_cConfigurations.Count - 1
            oConf = CType(m_cConfigurations(i), HWConfiguration)
            If oConf.Thickness > 0 Then
                If Math.Round(dblThickness, 4) <= oConf.Thickness Then
                    If oConf.Thickness - Math.Round(dblThickness, 4) < dDeltaS Then
                        dDeltaS = oConf.Thickness - Math.Round(dblThickness, 4)
                    End If
                End If
            End If
        Next

        Return dDeltaS

    End Function
#End Region

#End Region


End Class
