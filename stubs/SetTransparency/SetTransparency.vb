' Stand-in for the maker's module SetTransparency (called as SetTransparency.X): parts of the host
' scene made transparent while hardware is placed or an image is taken, and restored afterwards.
' A shape's transparency is the Transparency of its surface finish (0 = opaque, 100 = invisible);
' before the first change the original value is kept in name slots 529 (marker) and 530 (value) of
' the shape's variable component, so that the reset restores what the user had set.
Imports DordaTra

Public Module SetTransparency

    Private Const MARKER As String = "PART TRANSPARENCY CHANGED BY IronPRO"
    Private Const DEFAULT_TRANSPARENCY As Integer = 70

    ''' <summary>Sets the transparency of a shape's surface, keeping the original value for the reset.</summary>
    Public Sub SetSurfaceTransparent(ByVal objShape As Object, Optional ByVal iTransparence As Integer = 50)
        Dim objSurfaceFin As Object = SurfaceFinishOf(objShape)
        Dim objVariables As Object = VariablesOf(objShape)
        If CStr(objVariables.Variable(EyeVariableComponentVariables.triName, 529).Value) = "" Then
            objVariables.Variable(EyeVariableComponentVariables.triName, 529).Value = MARKER
            objVariables.Variable(EyeVariableComponentVariables.triName, 530).Value = Str(objSurfaceFin.Transparency)
        End If
        objSurfaceFin.Transparency = iTransparence
        objShape.MarkGraphicsDirty()
    End Sub

    ''' <summary>Gives a shape back the transparency it had before SetSurfaceTransparent.</summary>
    Public Sub ResetSurfaceTransparent(ByVal objShape As Object)
        Dim objSurfaceFin As Object = SurfaceFinishOf(objShape)
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objSurfaceFin.Transparency = 0
        Else
            Dim objVariables As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If CStr(objVariables.Variable(EyeVariableComponentVariables.triName, 529).Value) = MARKER Then
                objSurfaceFin.Transparency = Val(objVariables.Variable(EyeVariableComponentVariables.triName, 530).Value)
                objVariables.Variable(EyeVariableComponentVariables.triName, 529).Value = ""
                objVariables.Variable(EyeVariableComponentVariables.triName, 530).Value = ""
            End If
        End If
        objShape.MarkGraphicsDirty()
    End Sub

    ''' <summary>Makes the part of a tree shape transparent (bState True) or restores it.</summary>
    Public Sub setModelTransparent(ByVal objTShape As Object, ByVal bState As Boolean)
        setPartTransparent(objTShape.InstanceShape, bState)
    End Sub

    ''' <summary>Makes a part shape transparent (bState True) or restores it.</summary>
    Public Sub setPartTransparent(ByVal objShape As Object, ByVal bState As Boolean)
        If bState Then
            SetSurfaceTransparent(objShape, DEFAULT_TRANSPARENCY)
        Else
            ResetSurfaceTransparent(objShape)
        End If
    End Sub

    ''' <summary>
    ''' Makes the parts of an assembly tree shape transparent or restores them: its parts, and the
    ''' parts of its sub-assemblies; hardware assemblies and suppressed shapes are left as they are.
    ''' </summary>
    Public Sub traverseModelSettingTransp(ByVal objTShape As Object, ByVal bState As Boolean)
        Dim objChildShapes As Object = objTShape.ChildShapes
        For i As Integer = 1 To objChildShapes.Count
            Dim objChild As Object = objChildShapes.Item(i)
            Dim objShape As Object = objChild.InstanceShape
            If objShape.suppressed Then Continue For
            If objShape.Type = EyeShapeTypes.triCompoundShape Then
                setPartTransparent(objShape, bState)
            ElseIf objShape.Type = EyeShapeTypes.triGroupShape AndAlso Not IsHardwareAssembly(objShape) Then
                traverseModelSettingTransp(objChild, bState)
            End If
        Next
    End Sub

    ''' <summary>Like traverseModelSettingTransp, through every level and every part, hardware included.</summary>
    Public Sub traverseModelSettingTranspRICURSIVE(ByVal objTShape As Object, ByVal bState As Boolean)
        If objTShape Is Nothing Then Return
        Dim objChildShapes As Object = objTShape.ChildShapes
        For i As Integer = 1 To objChildShapes.Count
            Dim objChild As Object = objChildShapes.Item(i)
            Dim objShape As Object = objChild.InstanceShape
            If objShape.Type = EyeShapeTypes.triGroupShape Then
                traverseModelSettingTranspRICURSIVE(objChild, bState)
            Else
                setPartTransparent(objShape, bState)
            End If
        Next
    End Sub

    ''' <summary>Restores the origin marker (an assembly of small shapes) to full opacity.</summary>
    Public Sub ResetAssemblyOriginTransparency(ByVal objShape As Object)
        Dim objGroups As Object = objShape.Components(EyeShapeComponentTypes.triGroup)
        If objGroups.Count = 0 Then
            ResetSurfaceTransparent(objShape)
            Return
        End If
        Dim objShapes As Object = objGroups.Item(1).Shapes
        For i As Integer = 1 To objShapes.Count
            ResetSurfaceTransparent(objShapes.Item(i))
        Next
    End Sub

    Private Function SurfaceFinishOf(ByVal objShape As Object) As Object
        Dim objFinishes As Object = objShape.Components(EyeShapeComponentTypes.triShapeFinish)
        If objFinishes.Count = 0 Then Return objFinishes.Add.SurfaceFinish
        Return objFinishes.Item(1).SurfaceFinish
    End Function

    Private Function VariablesOf(ByVal objShape As Object) As Object
        Dim objVariables As Object = objShape.Components(EyeShapeComponentTypes.triVariable)
        If objVariables.Count = 0 Then Return objVariables.Add
        Return objVariables.Item(1)
    End Function

    Private Function IsHardwareAssembly(ByVal objShape As Object) As Boolean
        Dim objVariables As Object = objShape.Components(EyeShapeComponentTypes.triVariable)
        If objVariables.Count = 0 Then Return False
        Dim strKind As String = CStr(objVariables.Item(1).Variable(EyeVariableComponentVariables.triName, 1).Value)
        Return strKind = "HWAssembly" OrElse strKind = "Hardware Assembly"
    End Function

End Module
