' Stand-in for JalsarioMain.Utils (see Utils.vb): positions, rotations, expressions, sizebox and
' geometry. A shape's position component holds its position (X, Y, Z), its rotation (axis and angle
' in degrees), its anchor rotation (axis and angle) and its mirror state; its sizebox component holds
' length, width and height. Each variable has a value, an expression and a lock. Lengths of the
' host's automation objects are millimetres; its API (elements, matrices) counts in metres.
Imports DordaTra
Imports interop.ValvaVik
Imports ICAOCommon

Partial Public Module Utils

#Region "Position and rotation"

    Private Function PositionComponent(ByVal objShape As Object) As Object
        Return objShape.Components(EyeShapeComponentTypes.triPosition).Item(1)
    End Function

    ''' <summary>The shape's position: a part's or an assembly's in its parent, a feature's in its part
    ''' (through the feature holding it, for a shape of a multi-hole or multi-slot feature).</summary>
    Public Sub GetShapePosition(ByVal objShape As Object, ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        Dim objPos As Object = PositionComponent(objShape)
        dX = objPos.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        dY = objPos.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        dZ = objPos.Variable(EyePositionAndAnchorComponentVariables.triZ).Value
        If IsFeature(objShape) Then PositionTransform(objShape).GetTranslation(dX, dY, dZ)
    End Sub

    Private Function IsFeature(ByVal objShape As Object) As Boolean
        Dim cElement As HostScene.SceneElement = SceneUtils.ElementOf(objShape)
        Return cElement IsNot Nothing AndAlso cElement.ElementType = eZElementType.Z_ELEMENT_FEATURE
    End Function

    Public Function GetShapePositionX(ByVal objShape As Object) As Double
        Return PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triX).Value
    End Function

    Public Function GetShapePositionY(ByVal objShape As Object) As Double
        Return PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triY).Value
    End Function

    Public Function GetShapePositionZ(ByVal objShape As Object) As Double
        Return PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triZ).Value
    End Function

    Public Sub SetShapePosition(ByVal objShape As Object, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
        Dim objPos As Object = PositionComponent(objShape)
        objPos.Variable(EyePositionAndAnchorComponentVariables.triX).Value = dX
        objPos.Variable(EyePositionAndAnchorComponentVariables.triY).Value = dY
        objPos.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = dZ
    End Sub

    ''' <summary>The rotation of the shape: axis (dRotX, dRotY, dRotZ) and angle in degrees.</summary>
    Public Sub GetShapeRotation(ByVal objShape As Object, ByRef dRotX As Double, ByRef dRotY As Double, ByRef dRotZ As Double, ByRef dAngle As Double)
        Dim objPos As Object = PositionComponent(objShape)
        dRotX = objPos.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value
        dRotY = objPos.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value
        dRotZ = objPos.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value
        dAngle = objPos.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value
    End Sub

    Public Sub SetShapeRotation(ByVal objShape As Object, ByVal dRotX As Double, ByVal dRotY As Double, ByVal dRotZ As Double, ByVal dAngle As Double)
        Dim objPos As Object = PositionComponent(objShape)
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = dRotX
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = dRotY
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = dRotZ
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = dAngle
    End Sub

    ''' <summary>The rotation of the shape's anchor: axis and angle in degrees.</summary>
    Public Sub GetShapeAnchorRotation(ByVal objShape As Object, ByRef dRotX As Double, ByRef dRotY As Double, ByRef dRotZ As Double, ByRef dAngle As Double)
        Dim objPos As Object = PositionComponent(objShape)
        dRotX = objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotX).Value
        dRotY = objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotY).Value
        dRotZ = objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotZ).Value
        dAngle = objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotAngle).Value
    End Sub

    Public Sub SetShapeAnchorRotation(ByVal objShape As Object, ByVal dRotX As Double, ByVal dRotY As Double, ByVal dRotZ As Double, ByVal dAngle As Double)
        Dim objPos As Object = PositionComponent(objShape)
        objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotX).Value = dRotX
        objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotY).Value = dRotY
        objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotZ).Value = dRotZ
        objPos.Variable(EyePositionAndAnchorComponentVariables.triAnchorRotAngle).Value = dAngle
    End Sub

    ''' <summary>Locks or frees the shape's position (X, Y, Z and rotation).</summary>
    Public Sub SetPositionLockState(ByVal objShape As Object, ByVal bLocked As Boolean)
        Dim objPos As Object = PositionComponent(objShape)
        For Each eVar As EyePositionAndAnchorComponentVariables In New EyePositionAndAnchorComponentVariables() {
                EyePositionAndAnchorComponentVariables.triX, EyePositionAndAnchorComponentVariables.triY, EyePositionAndAnchorComponentVariables.triZ,
                EyePositionAndAnchorComponentVariables.triRotX, EyePositionAndAnchorComponentVariables.triRotY, EyePositionAndAnchorComponentVariables.triRotZ,
                EyePositionAndAnchorComponentVariables.triRotAngle}
            objPos.Variable(eVar).Lock = bLocked
        Next
    End Sub

    ''' <summary>Locks or frees the shape's anchor rotation.</summary>
    Public Sub SetAnchorLockState(ByVal objShape As Object, ByVal bLocked As Boolean)
        Dim objPos As Object = PositionComponent(objShape)
        For Each eVar As EyePositionAndAnchorComponentVariables In New EyePositionAndAnchorComponentVariables() {
                EyePositionAndAnchorComponentVariables.triAnchorRotX, EyePositionAndAnchorComponentVariables.triAnchorRotY,
                EyePositionAndAnchorComponentVariables.triAnchorRotZ, EyePositionAndAnchorComponentVariables.triAnchorRotAngle}
            objPos.Variable(eVar).Lock = bLocked
        Next
    End Sub

#End Region

#Region "Expressions"

    Public Sub SetShapeExpressionPositions(ByVal objShape As Object, ByVal strExprX As String, ByVal strExprY As String, ByVal strExprZ As String)
        SetShapeExpressionPositionX(objShape, strExprX)
        SetShapeExpressionPositionY(objShape, strExprY)
        SetShapeExpressionPositionZ(objShape, strExprZ)
    End Sub

    Public Sub SetShapeExpressionPositionX(ByVal objShape As Object, ByVal strExpr As String)
        PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triX).Expression = strExpr
    End Sub

    Public Sub SetShapeExpressionPositionY(ByVal objShape As Object, ByVal strExpr As String)
        PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triY).Expression = strExpr
    End Sub

    Public Sub SetShapeExpressionPositionZ(ByVal objShape As Object, ByVal strExpr As String)
        PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triZ).Expression = strExpr
    End Sub

    Public Function GetShapeParamExpression_X(ByVal objShape As Object) As String
        Return CStr(PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triX).Expression)
    End Function

    Public Function GetShapeParamExpression_Y(ByVal objShape As Object) As String
        Return CStr(PositionComponent(objShape).Variable(EyePositionAndAnchorComponentVariables.triY).Expression)
    End Function

    ''' <summary>Rotates the shape about the Y axis by the angle the expression gives.</summary>
    Public Sub SetShapeExpressionRotationY(ByVal objShape As Object, ByVal strExpr As String)
        Dim objPos As Object = PositionComponent(objShape)
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = 0
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = 1
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = 0
        objPos.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Expression = strExpr
    End Sub

#End Region

#Region "Sizebox"

    Private Function SizeboxComponent(ByVal objShape As Object) As Object
        Return objShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
    End Function

    Private Function GetSizeboxValue(ByVal objShape As Object, ByVal eVar As EyeSizeboxComponentVariables) As Double
        Return SizeboxComponent(objShape).Variable(eVar).Value
    End Function

    ''' <summary>The sizebox of the shape: length (X), width (Y), height (Z).</summary>
    Public Sub GetSizeboxDimension(ByVal objShape As Object, ByRef dLength As Double, ByRef dWidth As Double, ByRef dHeight As Double)
        Dim objSize As Object = SizeboxComponent(objShape)
        dLength = objSize.Variable(EyeSizeboxComponentVariables.triLength).Value
        dWidth = objSize.Variable(EyeSizeboxComponentVariables.triWidth).Value
        dHeight = objSize.Variable(EyeSizeboxComponentVariables.triHeight).Value
    End Sub

    Public Sub SetSizeboxDimension(ByVal objShape As Object, ByVal dLength As Double, ByVal dWidth As Double, ByVal dHeight As Double)
        Dim objSize As Object = SizeboxComponent(objShape)
        objSize.Variable(EyeSizeboxComponentVariables.triLength).Value = dLength
        objSize.Variable(EyeSizeboxComponentVariables.triWidth).Value = dWidth
        objSize.Variable(EyeSizeboxComponentVariables.triHeight).Value = dHeight
    End Sub

    Public Function GetSizeboxDimension_H(ByVal objShape As Object) As Double
        Return GetSizeboxValue(objShape, EyeSizeboxComponentVariables.triHeight)
    End Function

    Public Function GetSizeboxDimension_L(ByVal objShape As Object) As Double
        Return GetSizeboxValue(objShape, EyeSizeboxComponentVariables.triLength)
    End Function

    Public Sub SetSizeboxExpression_H(ByVal objShape As Object, ByVal strExpr As String)
        SizeboxComponent(objShape).Variable(EyeSizeboxComponentVariables.triHeight).Expression = strExpr
    End Sub

    Public Sub SetSizeboxExpression_L(ByVal objShape As Object, ByVal strExpr As String)
        SizeboxComponent(objShape).Variable(EyeSizeboxComponentVariables.triLength).Expression = strExpr
    End Sub

    Public Sub SetSizeboxExpression_W(ByVal objShape As Object, ByVal strExpr As String)
        SizeboxComponent(objShape).Variable(EyeSizeboxComponentVariables.triWidth).Expression = strExpr
    End Sub

#End Region

#Region "Geometry"

    Public Function GetPointDistance(ByVal dX1 As Double, ByVal dY1 As Double, ByVal dZ1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal dZ2 As Double) As Double
        Return Math.Sqrt((dX2 - dX1) ^ 2 + (dY2 - dY1) ^ 2 + (dZ2 - dZ1) ^ 2)
    End Function

    ' Rotates (dX, dY, dZ) about the axis by dAngle degrees (Rodrigues' formula).
    Private Sub RotateVector(ByVal dAxX As Double, ByVal dAxY As Double, ByVal dAxZ As Double, ByVal dAngle As Double, ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        Dim dLen As Double = Math.Sqrt(dAxX * dAxX + dAxY * dAxY + dAxZ * dAxZ)
        If dLen < 0.000000001 OrElse dAngle = 0 Then Return
        Dim kx As Double = dAxX / dLen, ky As Double = dAxY / dLen, kz As Double = dAxZ / dLen
        Dim dRad As Double = dAngle * Math.PI / 180.0
        Dim c As Double = Math.Cos(dRad), s As Double = Math.Sin(dRad)
        Dim dDot As Double = kx * dX + ky * dY + kz * dZ
        Dim cx As Double = ky * dZ - kz * dY
        Dim cy As Double = kz * dX - kx * dZ
        Dim cz As Double = kx * dY - ky * dX
        Dim rx As Double = dX * c + cx * s + kx * dDot * (1 - c)
        Dim ry As Double = dY * c + cy * s + ky * dDot * (1 - c)
        Dim rz As Double = dZ * c + cz * s + kz * dDot * (1 - c)
        dX = rx : dY = ry : dZ = rz
    End Sub

    ''' <summary>The depth of a hole feature in millimetres: number slot 22 of the maker's holes, else the height of its sizebox.</summary>
    Public Function getHoleDepth(ByVal objShape As Object) As Double
        If GetShapeMarker(objShape, 0) = "JalsarioEng" OrElse GetShapeMarker(objShape, 0) = "IPRODrill" Then
            Dim objVariable As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            Dim dDepth As Double = Val(CStr(objVariable.Variable(EyeVariableComponentVariables.triNumber, 22).Value))
            If dDepth <> 0 Then Return dDepth
        End If
        Return GetSizeboxDimension_H(objShape)
    End Function

    ''' <summary>The height in millimetres of the shape when it is a cylinder (a turned shape), else 0.</summary>
    Public Function IsThisShapeACylinder(ByVal objShape As Object) As Double
        If CInt(objShape.Type) <> EyeShapeTypes.triTurnShape Then Return 0
        Return GetSizeboxDimension_H(objShape)
    End Function

    ''' <summary>True when the shape is a horizontal panel turned upside down (its thin side's axis points down).</summary>
    Public Function IsTopReversedInConfiguration4(ByVal objShape As Object) As Boolean
        If GetPanelOrientation(objShape) <> 2 Then Return False
        Dim dSize(2) As Double
        GetSizeboxDimension(objShape, dSize(0), dSize(1), dSize(2))
        Dim iThin As Integer = 0
        For i As Integer = 1 To 2
            If dSize(i) < dSize(iThin) Then iThin = i
        Next
        Dim dN() As Double = {0, 0, 0}
        dN(iThin) = 1
        Dim dAxX, dAxY, dAxZ, dAngle As Double
        GetShapeRotation(objShape, dAxX, dAxY, dAxZ, dAngle)
        RotateVector(dAxX, dAxY, dAxZ, dAngle, dN(0), dN(1), dN(2))
        Return dN(2) < 0
    End Function

    ''' <summary>The unit normal of the plane through three points.</summary>
    Public Function GetPlaneNormal(ByVal cPt1 As ICVector4d, ByVal cPt2 As ICVector4d, ByVal cPt3 As ICVector4d) As ICVector4d
        Dim cU As New ICVector4d(cPt2.X - cPt1.X, cPt2.Y - cPt1.Y, cPt2.Z - cPt1.Z)
        Dim cV As New ICVector4d(cPt3.X - cPt1.X, cPt3.Y - cPt1.Y, cPt3.Z - cPt1.Z)
        Dim cNormal As ICVector4d = cU.Cross(cV)
        If cNormal.Length > 0 Then cNormal.Normalize()
        Return cNormal
    End Function

    ''' <summary>The transform of the shape in the frame of its part: a feature's position composed
    ''' with those of the features holding it; for a part (or an assembly), its own frame, the identity.</summary>
    Public Function PositionTransform(ByVal objShape As Object) As ICMatrix4d
        Dim cMatrix As New ICMatrix4d
        Do While IsFeature(objShape)
            Dim cShape As New ICShape
            cShape.Shape = objShape
            cMatrix.MultiplySelfByMatrix(cShape.PositionTransform)
            objShape = objShape.Parent
        Loop
        Return cMatrix
    End Function

    ''' <summary>The rotation of the shape's anchor, as a matrix.</summary>
    Public Function GetAnchorMtrx(ByVal objShape As Object) As ICMatrix4d
        Dim dX, dY, dZ, dAngle As Double
        GetShapeAnchorRotation(objShape, dX, dY, dZ, dAngle)
        Dim cMatrix As New ICMatrix4d
        If dAngle <> 0 AndAlso (dX <> 0 OrElse dY <> 0 OrElse dZ <> 0) Then
            cMatrix.SetRotationAboutArbitraryAxis(New ICVector4d(dX, dY, dZ), dAngle, True)
        End If
        Return cMatrix
    End Function

    ''' <summary>A matrix from the 16 values of a host matrix (row by row), its translation turned from the host's metres into the page's millimetres.</summary>
    Public Function GetMatrix4dFromArray(ByVal objData As Object, ByVal objPage As Object) As ICMatrix4d
        Dim cMatrix As New ICMatrix4d(CType(ZMathMatrix.FromObject(objData).Data, Double()))
        Dim cUnits As New UnitUtils
        Dim dX, dY, dZ As Double
        cMatrix.GetTranslation(dX, dY, dZ)
        cMatrix.SetTranslation(cUnits.ConvertUnits(objPage, dX, UnitUtils.ICUnit.icuMeter, UnitUtils.ICUnit.icuMillimeter),
                               cUnits.ConvertUnits(objPage, dY, UnitUtils.ICUnit.icuMeter, UnitUtils.ICUnit.icuMillimeter),
                               cUnits.ConvertUnits(objPage, dZ, UnitUtils.ICUnit.icuMeter, UnitUtils.ICUnit.icuMillimeter))
        Return cMatrix
    End Function

    ''' <summary>Mirrors the matrix: mode 1 in Y, 2 in X, 3 in Z (the reflection multiplied on the right); other modes leave it as it is.</summary>
    Public Sub mirrorTheMatrix(ByRef cMatrix As ICMatrix4d, ByVal iMode As Long)
        If iMode < 1 OrElse iMode > 3 Then Return
        Dim cMirror As New ICMatrix4d
        Select Case iMode
            Case 1 : cMirror(1, 1) = -1
            Case 2 : cMirror(0, 0) = -1
            Case 3 : cMirror(2, 2) = -1
        End Select
        cMatrix.MultiplySelfByMatrix(cMirror)
    End Sub

    ''' <summary>The ids of the vertices of the outer loop of a face of a body.</summary>
    Public Function GetExternalVertex(ByVal cBodyFace As IZBodyFace, ByVal lFaceID As Long) As Object
        Dim objBody As Object = cBodyFace
        Return objBody.GetFaceVertexIds(CInt(lFaceID))
    End Function

#End Region

End Module
