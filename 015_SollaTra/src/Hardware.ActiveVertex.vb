' Places a hardware element's active origin on a chosen vertex of a body face, rotates that
' origin, switches transparency of the surrounding assembly parts and converts parameter
' expressions. SetActiveTransformOnVertex builds m_cTransform from the vertex and the stored face
' rotation, then calls SetLocalOriginPosition, which places the arrow from m_cTransform plus the
' stored local offset. RotateActiveOrigin turns m_cTransform about its local Z and reapplies the
' same offset. RotateActiveOrigin reads m_cTransform without a check, so
' SetActiveTransformOnVertex must run first. The expression functions rewrite the shorthand S, H
' and L into parameter paths of the owning shape, and write the X parameter back, restoring the
' old expression when the new one reads back empty.
Imports System.Runtime.InteropServices
Imports GARDENIAPannello
Imports GARDENIASafeLib
Imports GARDENIADrill
Imports System.Math
Imports CadPoint = devDept.Geometry.Point3D
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports Environment = devDept.Eyeshot.Environment
Imports devDept.Eyeshot.Translators

Partial Public Class Hardware
#Region "Declared Variables"

#End Region

#Region "Procedure And Functions"

#Region "Set Position On Vertex"
    ''' <summary>
    ''' Takes face iIDxFace from the body's face ids, then vertex idx among that face's external
    ''' vertices, and uses the scaled vertex position as both the face origin and the new transform
    ''' position. Returns True on success. Any exception, such as an index out of range, is printed
    ''' and gives False, and fields set before the failure keep their new values.
    ''' </summary>
    Public Function SetActiveTransformOnVertex(idx As Integer, iIDxFace As Integer) As Boolean

        Try

            Dim geomFaceids As Object
            geomFaceids = m_cIZBody.GetFaceIds()

            Dim lFaceID As Long
            Dim lV As Long

            Dim geomVertexIds As Object
            Dim geomPoint3D As Object

            m_cFaceOriginPoint = Nothing
            m_cFaceOriginPoint = New ICAOCommon.ICVector4d

            ' Both indexes go straight into the returned arrays, so an out-of-range value throws
            ' and ends in the Catch.
            lFaceID = geomFaceids(iIDxFace)

            geomVertexIds = GetExternalVertex(m_cIZBody, lFaceID)


            lV = geomVertexIds(idx)
            geomPoint3D = m_cIZBody.GetPosition(lV)

            ' The scale factor is 1000 by default and 10 for the triACIS kernel. For example, a
            ' coordinate of 0.25 becomes 250 or 2.5, then is rounded to 4 decimals.
            Dim iConversionValue As Integer
            iConversionValue = 1000

            If m_objTShapePart.instanceshape.kerneltype = DordaTra.EyeShapeKernelTypes.triACIS Then
                iConversionValue = 10
            End If

            Dim dblX As Double
            Dim dblY As Double
            Dim dblZ As Double

            dblX = Math.Round(geomPoint3D(0) * iConversionValue, 4)
            dblY = Math.Round(geomPoint3D(1) * iConversionValue, 4)
            dblZ = Math.Round(geomPoint3D(2) * iConversionValue, 4)

            m_cFaceOriginPoint.SetPosition(dblX, dblY, dblZ)

            ' The previous transform is replaced. The position is set before the rotation, which
            ' comes from m_cFaceRotationVec and m_dFaceRotationAngle, so a rotation stored by
            ' RotateActiveOrigin carries over to a new vertex.
            m_cTransform = Nothing
            m_cTransform = New ICAOCommon.ICTransform()
            m_cTransform.SetPosition(dblX, dblY, dblZ)
            m_cTransform.SetRotation(m_cFaceRotationVec.X, m_cFaceRotationVec.Y, m_cFaceRotationVec.Z, m_dFaceRotationAngle)


            ' Runs after the new transform exists and before the stored local offset is applied
            ' again, so the offset is measured from the adjusted origin.
            Me.TurnZOriginRespectVertex(idx, iIDxFace)

            Me.SetLocalOriginPosition(Me.m_dblLocalX, Me.m_dblLocalY, Me.m_dblLocalZ)


            ' The opposite face and vertex are cleared before recalculation; only the non-edit
            ' branch can fill them again through getOppositeFaceAndVertex.
            m_iOppositeFace = -1
            m_iOppositeVertex = -1

            Me.calcLengtRespectAxes(idx, iIDxFace)
            If Not Me.m_bOnEdit Then
                ' Placement direction is 2 when m_dblLY is strictly greater than m_dblLX,
                ' otherwise 1, so equal lengths give 1.
                If (m_dblLY > m_dblLX) Then
                    m_iAxPlacementDir = 2
                Else
                    m_iAxPlacementDir = 1
                End If

                If getOppositeFaceAndVertex() Then
                    ' This only ever sets the flag to True; a False result leaves any earlier
                    ' value in place.
                    m_bOppositeSideEnabled = True
                End If
            End If

            Dim dRotX As Double
            Dim dRotY As Double
            Dim dRotZ As Double
            Dim dRotAngle As Double

            m_cTransform.GetRotation(dRotX, dRotY, dRotZ, dRotAngle)

            ' Refreshes the page so the moved origin and arrow are drawn.
            m_objTShapePart.instanceshape.Page.update()

            Return True
        Catch ex As Exception
            Debug.Print("Error in SetActiveTransformOnVertex")
            Debug.Print(ex.ToString())
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Stores the offset even if nothing is drawn, but exits before storing it when no transform
    ''' exists yet.
    ''' </summary>
    Public Sub SetLocalOriginPosition(dx As Double, dy As Double, dz As Double)

        If (m_cTransform Is Nothing) Then
            Exit Sub
        End If


        m_dblLocalX = dx
        m_dblLocalY = dy
        m_dblLocalZ = dz

        Dim cTransf As ICAOCommon.ICTransform
        cTransf = New ICAOCommon.ICTransform

        cTransf.InheritTransform(m_cTransform)
        ' The shift goes to cTransf, not to m_cTransform, so each call measures its offset from
        ' the vertex origin and offsets don't add up over repeated calls.
        cTransf.ShiftLocal(dx, dy, dz)

        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        cTransf.GetPosition(dblX, dblY, dblZ)

        Dim dblRotX As Double
        Dim dblRotY As Double
        Dim dblRotZ As Double
        Dim dblRotAngle As Double

        cTransf.GetRotation(dblRotX, dblRotY, dblRotZ, dblRotAngle)

        ' The shifted position is converted before it is used to place the arrow.
        Me.TransformLocalPosToGlobal(dblX, dblY, dblZ)

        ' Set the arrow
        If m_bDisplayArrow Then
            If (Me.m_objArrowShape Is Nothing) Then
                ' The arrow is created once, on first display, in blue with its first size
                ' argument one quarter of m_dblLArrow; the next check covers a creation that
                ' returns Nothing.
                Me.m_objArrowShape = Utils.CreateArrowShape(Me.m_objTShapePart.instanceshape, m_dblLArrow / 4, m_dblLArrow, RGB(0, 0, 255))
            End If

            If Me.m_objArrowShape IsNot Nothing Then

                Utils.SetShapePosition(Me.m_objArrowShape, dblX, dblY, dblZ)
                ' The arrow takes its rotation from the part rotation fields, not from cTransf.
                Utils.SetShapeRotation(Me.m_objArrowShape, Me.m_cFacePartRotationVec.X, Me.m_cFacePartRotationVec.Y, Me.m_cFacePartRotationVec.Z, Me.m_dFacePartRotationAngle)

                m_objArrowShape.Update()

            End If

            ' The origin shape is refreshed only while m_bDisplayArrow is set.
            Me.DisplayOriginShape()

        End If

    End Sub

    ' rotazione dell'origine
    Public Sub RotateActiveOrigin(dAngle As Double)

        ' Rotates m_cTransform by dAngle about local axis 3, then copies the resulting axis-angle
        ' back into the face rotation fields, so a later SetActiveTransformOnVertex rebuilds the
        ' transform with this rotation included.
        Dim geomNewMatrix As New ICAOCommon.ICMatrix4d
        Dim pNewVector As ICAOCommon.ICVector4d


        pNewVector = New ICAOCommon.ICVector4d

        m_cTransform.RotateAboutLocalAxis(3, dAngle)

        Dim dVecX, dVecY, dVecZ, dAngle2 As Double
        m_cTransform.GetRotation(dVecX, dVecY, dVecZ, dAngle2)

        m_cFaceRotationVec.SetPosition(dVecX, dVecY, dVecZ)
        m_dFaceRotationAngle = dAngle2

        XFormLocalToGlobalRotation(m_objTShapePart.instanceshape, dVecX, dVecY, dVecZ, dAngle2)

        DisplayOriginShape()

        ' Reapplying the stored offset moves the arrow to match the rotated transform.
        SetLocalOriginPosition(m_dblLocalX, m_dblLocalY, m_dblLocalZ)

    End Sub

    ''' <summary>
    ''' Returns True when the name variable of the first variable component is "Hardware Assembly"
    ''' or "HWAssembly". In every other case the function ends without a Return and gives the
    ''' default, False. Collections here are indexed from 1.
    ''' </summary>
    Public Function IsAssemblyHW(objShape As Object) As Boolean
        Dim objVar As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            objVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If (objVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "Hardware Assembly" Or
            objVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWAssembly") Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Works on the children of the main cabinet assembly when one is found, otherwise on the
    ''' children of the page's root shape. Compound shapes are set directly, group shapes are walked
    ''' unless they are hardware assemblies, and suppressed shapes and any other types are skipped.
    ''' </summary>
    Public Sub setAllPartsInAssemblyTransparent(bState As Boolean)
        If m_objTShapePart Is Nothing Then Exit Sub

        Dim lA As Long
        lA = 0

        Dim objShape As Object
        Dim i As Integer
        Dim objMainAssembly As Object
        objMainAssembly = Utils.GetMainTShapeCabinetAssembly(m_objTShapePart)

        If objMainAssembly Is Nothing Then
            For i = 1 To m_objTShapePart.instanceshape.Page.shape.ChildShapes.Count
                objShape = m_objTShapePart.instanceshape.Page.shape.ChildShapes.Item(i)

                If Not objShape Is Nothing Then

                    If objShape.InstanceShape.suppressed = False Then

                        If objShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                            SetTransparency.setModelTransparent(objShape, bState)
                        ElseIf objShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                            If Not IsAssemblyHW(objShape.InstanceShape) Then
                                SetTransparency.traverseModelSettingTransp(objShape, bState)
                            End If
                        End If
                    End If
                End If
            Next
        Else
            For i = 1 To objMainAssembly.ChildShapes.Count
                objShape = objMainAssembly.ChildShapes.Item(i)

                If Not objShape Is Nothing Then

                    If objShape.InstanceShape.suppressed = False Then

                        If objShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                            SetTransparency.setModelTransparent(objShape, bState)
                        ElseIf objShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                            If Not IsAssemblyHW(objShape.InstanceShape) Then
                                SetTransparency.traverseModelSettingTransp(objShape, bState)
                            End If
                        End If
                    End If
                End If
            Next

        End If


        ' When making parts transparent, the origin and arrow shapes have their transparency reset
        ' after the pass, since it may have reached them too.
        If bState Then
            If Me.m_objOriginShape IsNot Nothing Then
                SetTransparency.ResetAssemblyOriginTransparency(Me.m_objOriginShape)
            End If

            If Me.m_objArrowShape IsNot Nothing Then
                SetTransparency.ResetSurfaceTransparent(Me.m_objArrowShape)
            End If
        End If

        m_objTShapePart.instanceshape.Page.update()


    End Sub

#End Region

#Region "Parameters Functions"

    ''' <summary>
    ''' An empty input returns an empty string. Input containing "[" is treated as linked dimensions
    ''' and converted by the parser against the cabinet assembly.
    ''' </summary>
    Public Function ConvertStringToExpression(strReadable As String) As String
        Dim strExpression As String
        strExpression = ""

        If strReadable <> "" Then
            ' check if dimensions are linked
            If strReadable.Contains("[") Then
                Dim objMainTShapeAssembly As Object
                objMainTShapeAssembly = Utils.GetCabinetAssembly(Me.m_objTShapePart)
                strExpression = Parser.ConvertReadableToPositionalExpression(objMainTShapeAssembly.instanceshape, Me.m_objTShapePart.instanceshape, strReadable)
                Return strExpression
            End If

            Dim strCabinetNameId As String
            strCabinetNameId = m_objTShapePart.instanceshape.SystemName

            Dim strNewExression As String
            strNewExression = strReadable

            ' S, H and L are rewritten into paths under the shape's SystemName; panels get an
            ' extra Shape1 segment, so for a panel named P1 the L path is
            ' "Parent\P1\Shape1\Params\L".
            If Utils.IsShapeAPanel(m_objTShapePart.instanceshape) Then
                ' replace system variables
                strNewExression = ExprReplace(strNewExression, "S", "Parent\" & strCabinetNameId & "\Shape1\Params\S")
                strNewExression = ExprReplace(strNewExression, "H", "Parent\" & strCabinetNameId & "\Shape1\Params\H")
                strNewExression = ExprReplace(strNewExression, "L", "Parent\" & strCabinetNameId & "\Shape1\Params\L")

                strExpression = strNewExression
            Else
                ' replace system variables
                strNewExression = ExprReplace(strNewExression, "S", "Parent\" & strCabinetNameId & "\Params\S")
                strNewExression = ExprReplace(strNewExression, "H", "Parent\" & strCabinetNameId & "\Params\H")
                strNewExression = ExprReplace(strNewExression, "L", "Parent\" & strCabinetNameId & "\Params\L")

                strExpression = strNewExression
            End If
        End If
        Return strExpression
    End Function

    ''' <summary>
    ''' Non-empty expressions are converted by the parser against the cabinet assembly; an empty one
    ''' is returned unchanged.
    ''' </summary>
    Public Function ConvertExpressionToReadable(strExpression As String) As String


        If strExpression <> "" Then
            Dim objMainTShapeAssembly As Object
            objMainTShapeAssembly = Utils.GetCabinetAssembly(Me.m_objTShapePart)
            strExpression = Parser.ConvertPositionalExpressionToReadable(objMainTShapeAssembly.instanceshape, Me.m_objTShapePart.instanceshape, strExpression)

        End If

        Return strExpression
    End Function

    ''' <summary>
    ''' Writes the first parameter of the first parameters component of m_objAssElements. Each
    ''' Return Nothing in this Boolean function gives False, so a missing assembly, component or
    ''' parameter all read as failure.
    ''' </summary>
    Public Function SetParamExpression_X(strX As String) As Boolean

        ' verify if assembly hw is created
        If (m_objAssElements Is Nothing) Then
            Return Nothing
        End If

        'verify if parametric shape have been created
        If m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count <= 0 Then

            Return Nothing
        End If

        Dim objParameters As Object
        Dim strOldEpression As String
        Dim iID_Param_X As Long

        objParameters = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)

        iID_Param_X = objParameters.GetParameterAt(1)

        If Not objParameters.HasParameter(iID_Param_X) Then

            Return Nothing
        End If
        ' An empty expression is written directly and always counts as success.
        If strX = "" Then

            ' nuova espressione vuota
            objParameters.ParameterExpression(iID_Param_X) = strX

            Return True
        Else

            strOldEpression = objParameters.ParameterExpression(iID_Param_X)

            objParameters.ParameterExpression(iID_Param_X) = ""
            objParameters.ParameterExpression(iID_Param_X) = strX

            ' An empty read-back after setting strX is taken as rejection, and the old expression
            ' is restored so the parameter is not left blank.
            If objParameters.ParameterExpression(iID_Param_X) <> "" Then
                ' update expression
                Return True
            Else
                objParameters.ParameterExpression(iID_Param_X) = strOldEpression
                Return False ' expression not valid
            End If

        End If
    End Function
#End Region


#End Region

End Class
