' Stand-in for the maker's module ParamUtils (called as ParamUtils.X): named parameters of host
' shapes. A shape's parameters sit in its parameter components (Components(triParameters)); each
' parameter has an id (GetParameterAt(i), 1-based), a name, a value and an expression.
Imports DordaTra

Public Module ParamUtils

    ''' <summary>
    ''' Reads the parameter named strName (any case) of the shape into dValue and strExpression.
    ''' Returns its id, or 0 when the shape has no such parameter.
    ''' </summary>
    Public Function GetParamInShape(ByVal objShape As Object, ByVal strName As String, ByRef dValue As Double, ByRef strExpression As String) As Integer
        Dim objParams As Object = Nothing
        Dim lID As Integer = FindParameter(objShape, strName, objParams)
        If lID <> 0 Then
            dValue = objParams.ParameterValue(lID)
            strExpression = CStr(objParams.ParameterExpression(lID))
        End If
        Return lID
    End Function

    ''' <summary>True when the shape has a parameter named strName.</summary>
    Public Function DoesParameterExist(ByVal objShape As Object, ByVal strName As String) As Boolean
        Return FindParameter(objShape, strName, Nothing) <> 0
    End Function

    ''' <summary>
    ''' Gives the length parameter strName of the shape the expression strExpression, or, when that
    ''' is empty, the value dValue. A parameter the shape lacks is created.
    ''' </summary>
    Public Sub SetLengthParamInShape(ByVal objShape As Object, ByVal strName As String, ByVal dValue As Double, ByVal strExpression As String)
        Dim objParams As Object = Nothing
        Dim lID As Integer = FindParameter(objShape, strName, objParams)
        If lID = 0 Then
            Dim objComponents As Object = objShape.Components(EyeShapeComponentTypes.triParameters)
            If objComponents.Count = 0 Then
                objParams = objComponents.Add
            Else
                objParams = objComponents.Item(1)
            End If
            lID = objParams.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, strName, dValue)
        End If
        If strExpression <> "" Then
            objParams.ParameterExpression(lID) = strExpression
        Else
            objParams.ParameterExpression(lID) = ""
            objParams.ParameterValue(lID) = dValue
        End If
    End Sub

    ''' <summary>
    ''' Adds to cOutput the parameter components of the shape that hold parameters (with
    ''' bSearchFeatures, also those of the features in its history). Returns how many it added.
    ''' </summary>
    Public Function GetParamsInShape(ByVal objShape As Object, ByVal cOutput As ArrayList, ByVal bSearchFeatures As Boolean) As Integer
        Dim iAdded As Integer = 0
        Dim objComponents As Object = objShape.Components(EyeShapeComponentTypes.triParameters)
        For i As Integer = 1 To objComponents.Count
            Dim objParams As Object = objComponents.Item(i)
            If objParams.NumberOfParameters > 0 Then
                cOutput.Add(objParams)
                iAdded += 1
            End If
        Next
        If bSearchFeatures Then
            Dim objHistory As Object = objShape.Components(EyeShapeComponentTypes.triHistory)
            If objHistory.Count > 0 Then
                Dim objShapes As Object = objHistory.Item(1).Shapes
                For i As Integer = 1 To objShapes.Count
                    iAdded += GetParamsInShape(objShapes.Item(i), cOutput, True)
                Next
            End If
        End If
        Return iAdded
    End Function

    ' The id of the parameter named strName (any case) and the component holding it; 0 when absent.
    Private Function FindParameter(ByVal objShape As Object, ByVal strName As String, ByRef objFoundIn As Object) As Integer
        Dim objComponents As Object = objShape.Components(EyeShapeComponentTypes.triParameters)
        For iComp As Integer = 1 To objComponents.Count
            Dim objParams As Object = objComponents.Item(iComp)
            For i As Integer = 1 To objParams.NumberOfParameters
                Dim lID As Integer = objParams.GetParameterAt(i)
                If objParams.HasParameter(lID) AndAlso String.Equals(CStr(objParams.ParameterName(lID)), strName, StringComparison.OrdinalIgnoreCase) Then
                    objFoundIn = objParams
                    Return lID
                End If
            Next
        Next
        Return 0
    End Function

End Module
