' Places a hardware assembly and keeps its position in sync with the parameters and variables
' stored on its shapes. SetHWAssemblyPosition turns the local offsets m_dblLocalX/Y/Z into a
' global position, applies the face rotation, and applies an extra edge shift.
' SetParametricalPosition writes a position expression into the X or Y parameter and then calls
' GetPositionParameters, which copies parameters 1 to 3 of the first parameters component back
' into those local offsets. SetAttributesToPart records the assembly's SystemID in the part's
' number variables, then stores the part's position and bounding-box size.
Option Strict Off
Option Explicit On

Imports ICAOCommon
Imports interop.ValvaVik
Imports InfragisticsWinTree = Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTabControl
Imports GARDENIASafeLib.GARDENIASafeLib.ESLSafeLib
Imports GARDENIADrill

Imports System.Drawing.Imaging

Partial Public Class Hardware

#Region " Module variables "


#End Region

#Region " Methods "

    Private Sub SetHWAssemblyPosition()

        Dim dPosX, dPosY, dPosZ As Double
        Dim cTransform As ICTransform
        Dim dRotX, dRotY, dRotZ, dRotAngle As Double

        ' The new transform inherits m_cTransform and is then shifted by the local offsets, so the
        ' position read back is the local offset taken through the inherited frame. The rotation
        ' read here is not applied; the face-part rotation fields are used instead.
        cTransform = New ICTransform
        cTransform.InheritTransform(m_cTransform)
        cTransform.ShiftLocal(m_dblLocalX, m_dblLocalY, m_dblLocalZ)

        cTransform.GetPosition(dPosX, dPosY, dPosZ)
        cTransform.GetRotation(dRotX, dRotY, dRotZ, dRotAngle)

        TransformLocalPosToGlobal(dPosX, dPosY, dPosZ)

        ' Anchor and position locks are released so the shape can be moved, then locked again once
        ' position and rotation are set.
        Utils.SetAnchorLockState(m_objAssElements, False)
        Utils.SetPositionLockState(m_objAssElements, False)
        Utils.SetShapePosition(m_objAssElements, dPosX, dPosY, dPosZ)
        Utils.SetShapeRotation(m_objAssElements, m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)

        Utils.SetAnchorLockState(m_objAssElements, True)
        Utils.SetPositionLockState(m_objAssElements, True)
        Try
            ' Edge placement adds a shift of a tenth of m_dOffset. On a straight edge it moves
            ' along X, negative for face 0 and positive for any other face; with m_dOffset = 50
            ' that is -5 or +5. On a curved edge only face 1 moves, by -5 along Z.
            If m_bPlacementOnEdge = True Then
                If m_bPlacementOnCurvedEdge = False Then
                    Utils.SetPositionLockState(m_objAssElements, False)

                    If m_iIdxSelectedFace = 0 Then
                        m_objAssElements.shift(-m_dOffset / 10, 0, 0, False)
                    Else
                        m_objAssElements.shift(m_dOffset / 10, 0, 0, False)
                    End If

                    Utils.SetPositionLockState(m_objAssElements, True)
                Else
                    Utils.SetPositionLockState(m_objAssElements, False)
                    If m_iIdxSelectedFace = 1 Then
                        m_objAssElements.shift(0, 0, -m_dOffset / 10, False)
                    End If
                    Utils.SetPositionLockState(m_objAssElements, True)
                End If
            End If
        Catch exc As Exception

        End Try

    End Sub

    ''' <summary>
    ''' An empty string or an edge placement leaves the position unchanged. Otherwise the converted
    ''' expression goes to X when m_iAxPlacementDir is 2 and to Y for any other value. Re-reading
    ''' the parameters afterwards updates the local offsets and the local origin.
    ''' </summary>
    Public Sub SetParametricalPosition(ByVal strPositionalParam As String)
        Dim strPositionalParamExp As String

        If strPositionalParam = "" Then Exit Sub
        If m_bPlacementOnEdge = True Then Exit Sub
        strPositionalParamExp = ConvertStringToExpression(strPositionalParam)

        If m_iAxPlacementDir = 2 Then
            SetParamExpression_X(strPositionalParamExp)
        Else
            SetParamExpression_Y(strPositionalParamExp)
        End If

        GetPositionParameters()
    End Sub

    ''' <summary>
    ''' Returns False when there is no assembly or no parameters component. Only parameters that
    ''' exist overwrite their cached local value, so a missing one keeps its old offset.
    ''' SetLocalOriginPosition is still called with the merged values, and the function returns
    ''' True.
    ''' </summary>
    Private Function GetPositionParameters() As Boolean
        Dim objSolid As Object
        Dim lCodeVar As Long

        If m_objAssElements Is Nothing Then Return False
        If m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then

            objSolid = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1) 'Solid3d
            lCodeVar = objSolid.GetParameterAt(1)
            If objSolid.HasParameter(lCodeVar) = True Then
                m_dblLocalX = objSolid.ParameterValue(lCodeVar)
            End If
            lCodeVar = objSolid.GetParameterAt(2)
            If objSolid.HasParameter(lCodeVar) = True Then
                m_dblLocalY = objSolid.ParameterValue(lCodeVar)
            End If
            lCodeVar = objSolid.GetParameterAt(3)
            If objSolid.HasParameter(lCodeVar) = True Then
                m_dblLocalZ = objSolid.ParameterValue(lCodeVar)
            End If
            SetLocalOriginPosition(m_dblLocalX, m_dblLocalY, m_dblLocalZ)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Compares each existing parameter 1 to 3 with its cached local value using exact inequality
    ''' and returns True at the first difference. A missing assembly, a missing component or no
    ''' differences all give the default False.
    ''' </summary>
    Private Function IsPositionParametersChanged() As Boolean
        Dim objSolid As Object
        Dim lCodeVar As Long

        If m_objAssElements Is Nothing Then Exit Function
        If m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then

            objSolid = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1) 'Solid3d
            lCodeVar = objSolid.GetParameterAt(1)
            If objSolid.HasParameter(lCodeVar) = True Then
                If m_dblLocalX <> objSolid.ParameterValue(lCodeVar) Then
                    Return True
                End If
            End If
            lCodeVar = objSolid.GetParameterAt(2)
            If objSolid.HasParameter(lCodeVar) = True Then
                If m_dblLocalY <> objSolid.ParameterValue(lCodeVar) Then
                    Return True
                End If
            End If
            lCodeVar = objSolid.GetParameterAt(3)
            If objSolid.HasParameter(lCodeVar) = True Then
                If m_dblLocalZ <> objSolid.ParameterValue(lCodeVar) Then
                    Return True
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Returns True only when the element has an attribute set named "SollaTra". With Resume Next,
    ''' an error in the lookup leaves cAttributeSet as Nothing, so the result stays False.
    ''' </summary>
    Private Function AreThereAttributes(ByVal cIZelem As IZElement) As Boolean
        Dim cIZAttributeMgr As IZAttributeMgr
        Dim cAttributeSet As IZAttributeSet


        On Error Resume Next
        AreThereAttributes = False
        If cIZelem Is Nothing = False Then
            cIZAttributeMgr = cIZelem.AttributeMgr
            cAttributeSet = cIZAttributeMgr.GetAttributeSet("SollaTra")
            If cAttributeSet Is Nothing = False Then
                AreThereAttributes = True
                Exit Function
            End If
        End If
        On Error GoTo 0

    End Function


    ''' <summary>
    ''' Runs only when m_cIZAssElements is set and otherwise returns False. m_objTShapePart and
    ''' m_objAssElements must then already exist.
    ''' </summary>
    Private Function SetAttributesToPart() As Boolean
        Dim objVariable As Object
        Dim bRefNumberAssigned As Boolean

        If m_cIZAssElements Is Nothing = False Then

            ' Reuses the first variables component of the instance shape, or adds one if there is
            ' none.
            If m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVariable = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1) 'Solid3d
            Else
                objVariable = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            End If

            bRefNumberAssigned = False
            Dim n As Integer = 0
            ' Scans number variables 2000 to 2099 and stops at the first slot that is zero or
            ' negative, writing the SystemID there, or at a slot already holding it. For example,
            ' with 2000 holding 17 and 2001 holding 0, the ID goes into 2001. If all 100 slots
            ' hold other values, the result is False.
            Do
                If objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2000 + n).value <= 0 Then
                    objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2000 + n).value = m_objAssElements.SystemID
                    bRefNumberAssigned = True
                ElseIf objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2000 + n).value = m_objAssElements.SystemID Then
                    bRefNumberAssigned = True
                End If
                n = n + 1
            Loop Until bRefNumberAssigned Or n >= 100

            ' Position and size are stored whether or not a slot was found.
            SetPosAndDimInfoInsidePart()
            SetAttributesToPart = bRefNumberAssigned
        End If
    End Function

    ''' <summary>
    ''' Does nothing unless the instance shape already has a variables component.
    ''' </summary>
    Private Sub SetPosAndDimInfoInsidePart()
        Dim objVariable As Object
        Dim dMinPosX, dMinPosY, dMinPosZ As Double

        If m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            objVariable = m_objTShapePart.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1) 'Solid3d

            'calcolo del min pos X min Pos Y e min pos Z degli elementi bbx e li metto come variabili di asm part
            Utils.GetShapePosition(m_objTShapePart.instanceshape, dMinPosX, dMinPosY, dMinPosZ)

            ' Variables 3000 to 3002 take the shape position as read.
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3000).value = dMinPosX
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3001).value = dMinPosY
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3002).value = dMinPosZ

            Dim objBbx As Object
            Dim cIZPart As IZPart

            cIZPart = Utils.XFormTShapeToIZElement(m_objTShapePart)
            Dim cIZBody As IZBody = cIZPart.GetBody(True)
            ' The bounding box is indexed with 0 to 2 as minimum X, Y, Z and 3 to 5 as maximum X,
            ' Y, Z, as the subtractions below show.
            objBbx = cIZBody.GetBoundingBox

            ' Each extent is multiplied by 1000; an X range from 0 to 0.25 stores 250. The
            ' position variables are reused to hold these sizes.
            dMinPosX = (objBbx(3) - objBbx(0)) * 1000
            dMinPosY = (objBbx(4) - objBbx(1)) * 1000
            dMinPosZ = (objBbx(5) - objBbx(2)) * 1000

            ' Variables 3003 to 3005 take the X, Y and Z sizes.
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3003).value = dMinPosX
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3004).value = dMinPosY
            objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3005).value = dMinPosZ
        End If

    End Sub


#End Region

End Class
