' Stand-in for JalsarioMain.Utils (see Utils.vb): kinds of shapes, panels and cabinets.
' A shape's kind is read from its first variable component: name 0 is the maker ("JalsarioEng" for
' its features), name 1 the kind. Kinds: panels "PROPanel…", generic panels "PanelGeneric…", curved
' panels "PanelCurved…", mouldings "Moulding…" (compound shapes); hardware "HWAssembly" /
' "Hardware Assembly"; cabinets "OkeCabinet", "AngularCabinet", "AngularAssembly", "PROPanelXT"; and
' the assemblies "OkeTop", "OkeDoors", "OkeDrawers", "OkeFrame" (group shapes); PROActive elements
' have "PROACTIVE" in name 1, architectural parts "Architectural", draft features "OKEDRAFT".
' A panel's thickness (S) is the smallest side of its sizebox; where that side points in the panel's
' parent gives its orientation: 0 along X (a side), 1 along Y (a back or front), 2 along Z
' (horizontal), 3 slanted. Its length (L) and height (H) are the other two sides: L along X and H
' along Y for a horizontal panel, L along Z and H along Y for a side, L along X and H along Z for a
' back; for a slanted panel L is the longer one.
Imports DordaTra

Partial Public Module Utils

    Private Const HW_PARAMETRIC_CLASS_ID As String = "{33A11B63-8DAD-431B-9907-078207A1E2C0}"
    Private Const PN_LOCKED_SLOT As Integer = 1990

#Region "Markers"

    ' Name slot iIndex of the shape's first variable component, "" when there is none.
    Private Function GetShapeMarker(ByVal objShape As Object, ByVal iIndex As Integer) As String
        Try
            Dim objVariables As Object = objShape.Components(EyeShapeComponentTypes.triVariable)
            If objVariables.Count = 0 Then Return ""
            Dim objValue As Object = objVariables.Item(1).Variable(EyeVariableComponentVariables.triName, iIndex).Value
            If objValue Is Nothing Then Return ""
            Return objValue.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function IsCompound(ByVal objShape As Object) As Boolean
        Return objShape.Type = EyeShapeTypes.triCompoundShape
    End Function

    Private Function IsGroup(ByVal objShape As Object) As Boolean
        Return objShape.Type = EyeShapeTypes.triGroupShape
    End Function

#End Region

#Region "Kinds of shapes"

    Public Function IsShapeAPanel(ByVal objShape As Object) As Boolean
        Return IsCompound(objShape) AndAlso GetShapeMarker(objShape, 1).StartsWith("PROPanel")
    End Function

    Public Function IsShapeAGenericPanel(ByVal objShape As Object) As Boolean
        Return IsCompound(objShape) AndAlso GetShapeMarker(objShape, 1).StartsWith("PanelGeneric")
    End Function

    Public Function IsShapeACurvedPanel(ByVal objShape As Object) As Boolean
        Return IsCompound(objShape) AndAlso GetShapeMarker(objShape, 1).StartsWith("PanelCurved")
    End Function

    Public Function IsShapeAMouldingPart(ByVal objShape As Object) As Boolean
        Return IsCompound(objShape) AndAlso GetShapeMarker(objShape, 1).StartsWith("Moulding")
    End Function

    Public Function IsAssemblyHW(ByVal objShape As Object) As Boolean
        Dim strKind As String = GetShapeMarker(objShape, 1)
        Return strKind = "HWAssembly" OrElse strKind = "Hardware Assembly"
    End Function

    ''' <summary>A hardware assembly driven by the parametric hardware add-in (its add-on class id).</summary>
    Public Function IsAssemblyParametricHW(ByVal objShape As Object) As Boolean
        If Not IsAssemblyHW(objShape) Then Return False
        Try
            Dim objAddOns As Object = objShape.Components(EyeShapeComponentTypes.triAddOn)
            If objAddOns.Count = 0 Then Return False
            Return CStr(objAddOns.Item(1).Variable(EyeAddOnComponentVariables.triClassID).Value) = HW_PARAMETRIC_CLASS_ID
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function IsAssemblyCabinet(ByVal objShape As Object) As Boolean
        If Not IsGroup(objShape) Then Return False
        Select Case GetShapeMarker(objShape, 1)
            Case "OkeCabinet", "AngularCabinet", "AngularAssembly", "PROPanelXT"
                Return True
        End Select
        Return False
    End Function

    Public Function IsCabinetAssembly(ByVal objShape As Object) As Boolean
        Return IsAssemblyCabinet(objShape)
    End Function

    ''' <summary>A cabinet that sits in no other cabinet.</summary>
    Public Function IsMainAssemblyCabinet(ByVal objShape As Object) As Boolean
        If Not IsAssemblyCabinet(objShape) Then Return False
        Dim objTShape As Object = XFormShapeToTreeShape(objShape)
        If objTShape Is Nothing Then Return True
        Return GetTShapeCabinetAssembly(GetParentTShape(objTShape), False) Is Nothing
    End Function

    ''' <summary>A cabinet tree shape inside another cabinet.</summary>
    Public Function IsSubCabinet(ByVal objTShape As Object) As Boolean
        If Not IsAssemblyCabinet(objTShape.instanceshape) Then Return False
        Return GetTShapeCabinetAssembly(GetParentTShape(objTShape), False) IsNot Nothing
    End Function

    Public Function IsTopAssembly(ByVal objShape As Object) As Boolean
        Return IsGroup(objShape) AndAlso GetShapeMarker(objShape, 1) = "OkeTop"
    End Function

    Public Function IsDoorsAssembly(ByVal objShape As Object) As Boolean
        Return IsGroup(objShape) AndAlso GetShapeMarker(objShape, 1) = "OkeDoors"
    End Function

    Public Function IsDrawersAssembly(ByVal objShape As Object) As Boolean
        Return IsGroup(objShape) AndAlso GetShapeMarker(objShape, 1) = "OkeDrawers"
    End Function

    Public Function IsDrawerAssembly(ByVal objShape As Object) As Boolean
        Return IsDrawersAssembly(objShape)
    End Function

    Public Function IsFrameAssembly(ByVal objShape As Object) As Boolean
        Return IsGroup(objShape) AndAlso GetShapeMarker(objShape, 1) = "OkeFrame"
    End Function

    ''' <summary>An assembly that holds exactly one shape, a panel.</summary>
    Public Function IsSinglePanelAssembly(ByVal objShape As Object) As Boolean
        If Not IsGroup(objShape) OrElse IsAssemblyHW(objShape) Then Return False
        Dim objTShape As Object = XFormShapeToTreeShape(objShape)
        If objTShape Is Nothing Then Return False
        Dim objChildShapes As Object = objTShape.childshapes
        If CInt(objChildShapes.Count) <> 1 Then Return False
        Dim objChild As Object = objChildShapes.Item(1).instanceshape
        Return IsShapeAPanel(objChild) OrElse IsShapeAGenericPanel(objChild) OrElse IsShapeACurvedPanel(objChild)
    End Function

    Public Function IsPROActiveElement(ByVal objShape As Object) As Boolean
        Return GetShapeMarker(objShape, 1).ToUpper.Contains("PROACTIVE")
    End Function

    Public Function IsArchitecturalPart(ByVal objShape As Object) As Boolean
        Return GetShapeMarker(objShape, 1) = "Architectural"
    End Function

    Public Function IsOKEDRAFTFeaturesElement(ByVal objShape As Object) As Boolean
        Return GetShapeMarker(objShape, 1) = "OKEDRAFT"
    End Function

    ''' <summary>A feature of the maker's (name 0 "JalsarioEng").</summary>
    Public Function IsIShapeAnJalsarioFeatures(ByVal objShape As Object) As Boolean
        Return GetShapeMarker(objShape, 0) = "JalsarioEng"
    End Function

    Public Function isShapeAMultiHole(ByVal objShape As Object) As Boolean
        Return GetShapeMarker(objShape, 0) = "JalsarioEng" AndAlso GetShapeMarker(objShape, 1) = "MHoleComponent"
    End Function

    ''' <summary>The part number of the shape is locked (number slot 1990 of its variable component).</summary>
    Public Function IsPartNumberLocked(ByVal objShape As Object) As Boolean
        Try
            Dim objVariables As Object = objShape.Components(EyeShapeComponentTypes.triVariable)
            If objVariables.Count = 0 Then Return False
            Return CDbl(objVariables.Item(1).Variable(EyeVariableComponentVariables.triNumber, PN_LOCKED_SLOT).Value) <> 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub SetPartNumberLocked(ByVal objShape As Object, ByVal bLocked As Boolean)
        Dim objVariables As Object = objShape.Components(EyeShapeComponentTypes.triVariable)
        Dim objVariable As Object
        If objVariables.Count = 0 Then
            objVariable = objVariables.Add
        Else
            objVariable = objVariables.Item(1)
        End If
        objVariable.Variable(EyeVariableComponentVariables.triNumber, PN_LOCKED_SLOT).Value = If(bLocked, 1, 0)
    End Sub

#End Region

#Region "Panels"

    Public Function GetPanelValue_L(ByVal objShape As Object) As Double
        Dim iOrient As Integer, dL, dH, dS As Double
        GetPanelGeometry(objShape, iOrient, dL, dH, dS)
        Return dL
    End Function

    Public Function GetPanelValue_H(ByVal objShape As Object) As Double
        Dim iOrient As Integer, dL, dH, dS As Double
        GetPanelGeometry(objShape, iOrient, dL, dH, dS)
        Return dH
    End Function

    Public Function GetPanelValue_S(ByVal objShape As Object) As Double
        Dim iOrient As Integer, dL, dH, dS As Double
        GetPanelGeometry(objShape, iOrient, dL, dH, dS)
        Return dS
    End Function

    ''' <summary>
    ''' Where the panel's thickness points in its parent: 0 along X (side), 1 along Y (back or
    ''' front), 2 along Z (horizontal), 3 slanted; -1 when the shape is no panel.
    ''' </summary>
    Public Function GetPanelOrientation(ByVal objShape As Object) As Integer
        If Not (IsShapeAPanel(objShape) OrElse IsShapeAGenericPanel(objShape) OrElse IsShapeACurvedPanel(objShape)) Then Return -1
        Dim iOrient As Integer, dL, dH, dS As Double
        GetPanelGeometry(objShape, iOrient, dL, dH, dS)
        Return iOrient
    End Function

    ' The orientation and the length, height and thickness of a box-shaped part (see the top of the file).
    Private Sub GetPanelGeometry(ByVal objShape As Object, ByRef iOrient As Integer, ByRef dL As Double, ByRef dH As Double, ByRef dS As Double)
        Dim dSize(2) As Double
        GetSizeboxDimension(objShape, dSize(0), dSize(1), dSize(2))
        Dim dAxX, dAxY, dAxZ, dAngle As Double
        GetShapeRotation(objShape, dAxX, dAxY, dAxZ, dAngle)
        ' For each side of the box: the parent axis it points along (0 X, 1 Y, 2 Z), -1 if none.
        Dim iAlong(2) As Integer
        For i As Integer = 0 To 2
            Dim dV() As Double = {0, 0, 0}
            dV(i) = 1
            RotateVector(dAxX, dAxY, dAxZ, dAngle, dV(0), dV(1), dV(2))
            iAlong(i) = -1
            For j As Integer = 0 To 2
                If Math.Abs(Math.Abs(dV(j)) - 1) < 0.000001 Then iAlong(i) = j
            Next
        Next
        Dim iThin As Integer = 0
        For i As Integer = 1 To 2
            If dSize(i) < dSize(iThin) Then iThin = i
        Next
        dS = dSize(iThin)
        Dim iOther1 As Integer = (iThin + 1) Mod 3, iOther2 As Integer = (iThin + 2) Mod 3
        iOrient = If(iAlong(iThin) < 0, 3, iAlong(iThin))
        ' The parent axis that the length runs along, for each orientation.
        Dim iLengthAxis As Integer = -1
        Select Case iOrient
            Case 0 : iLengthAxis = 2
            Case 1, 2 : iLengthAxis = 0
        End Select
        If iLengthAxis >= 0 AndAlso iAlong(iOther2) = iLengthAxis Then
            dL = dSize(iOther2) : dH = dSize(iOther1)
        ElseIf iLengthAxis >= 0 AndAlso iAlong(iOther1) = iLengthAxis Then
            dL = dSize(iOther1) : dH = dSize(iOther2)
        Else
            dL = Math.Max(dSize(iOther1), dSize(iOther2)) : dH = Math.Min(dSize(iOther1), dSize(iOther2))
        End If
    End Sub

    ''' <summary>The panel of a front or other assembly: the shape itself or the first panel below it.</summary>
    Public Function GetShapePartPanel(ByVal objShape As Object) As Object
        If IsShapeAPanel(objShape) OrElse IsShapeAGenericPanel(objShape) Then Return objShape
        Dim arrPanels As ArrayList = GetShapesPanel(objShape)
        If arrPanels.Count = 0 Then Return Nothing
        Return arrPanels(0)
    End Function

    ''' <summary>The shape itself when it is a panel, else the panel shapes below it (assemblies searched through, hardware and cabinets skipped).</summary>
    Public Function GetShapesPanel(ByVal objShape As Object) As ArrayList
        Dim arrShapes As New ArrayList
        If IsAnyPanel(objShape) Then
            arrShapes.Add(objShape)
            Return arrShapes
        End If
        Dim objTShape As Object = XFormShapeToTreeShape(objShape)
        If objTShape Is Nothing Then Return arrShapes
        For Each objTPanel As Object In GetTShapesPanel(objTShape)
            arrShapes.Add(objTPanel.instanceshape)
        Next
        Return arrShapes
    End Function

    ''' <summary>The tree shape itself when it is a panel, else the panel tree shapes below it (assemblies searched through, hardware and cabinets skipped).</summary>
    Public Function GetTShapesPanel(ByVal objTShape As Object) As ArrayList
        Dim arrList As New ArrayList
        CollectTShapes(objTShape, arrList, AddressOf IsAnyPanel)
        Return arrList
    End Function

    ''' <summary>The parts (compound shapes that are no panel and no moulding) below an assembly (not in its cabinets); none for a part, whose children are its features.</summary>
    Public Function GetTShapesParts(ByVal objTShape As Object) As ArrayList
        Dim arrList As New ArrayList
        If CLng(objTShape.tsid) = 0 OrElse IsGroup(objTShape.instanceshape) Then CollectChildTShapes(objTShape, arrList, AddressOf IsPlainPart)
        Return arrList
    End Function

    Public Function GetTShapesMouldings(ByVal objTShape As Object) As ArrayList
        Dim arrList As New ArrayList
        CollectTShapes(objTShape, arrList, AddressOf IsShapeAMouldingPart)
        Return arrList
    End Function

    ''' <summary>The hardware assemblies: the tree shape itself or those below it.</summary>
    Public Function GetTShapesHW(ByVal objTShape As Object) As ArrayList
        Dim arrList As New ArrayList
        CollectTShapes(objTShape, arrList, AddressOf IsAssemblyHW)
        Return arrList
    End Function

    Private Function IsAnyPanel(ByVal objShape As Object) As Boolean
        Return IsShapeAPanel(objShape) OrElse IsShapeAGenericPanel(objShape) OrElse IsShapeACurvedPanel(objShape)
    End Function

    Private Function IsPlainPart(ByVal objShape As Object) As Boolean
        Return IsCompound(objShape) AndAlso Not IsAnyPanel(objShape) AndAlso Not IsShapeAMouldingPart(objShape)
    End Function

    ' The tree shape itself when it matches fTest, else the children below it that match;
    ' assemblies are searched through, except hardware and cabinets (listed under their own node).
    Private Sub CollectTShapes(ByVal objTShape As Object, ByVal arrList As ArrayList, ByVal fTest As Func(Of Object, Boolean))
        If objTShape Is Nothing Then Return
        If CLng(objTShape.tsid) <> 0 AndAlso fTest(objTShape.instanceshape) Then
            arrList.Add(objTShape)
            Return
        End If
        CollectChildTShapes(objTShape, arrList, fTest)
    End Sub

    Private Sub CollectChildTShapes(ByVal objTShape As Object, ByVal arrList As ArrayList, ByVal fTest As Func(Of Object, Boolean))
        If CLng(objTShape.tsid) <> 0 AndAlso IsAssemblyCabinet(objTShape.instanceshape) Then Return
        Dim objChildShapes As Object = objTShape.childshapes
        For i As Integer = 1 To objChildShapes.Count
            Dim objChild As Object = objChildShapes.Item(i)
            Dim objShape As Object = objChild.instanceshape
            If fTest(objShape) Then
                arrList.Add(objChild)
            ElseIf IsGroup(objShape) AndAlso Not IsAssemblyHW(objShape) Then
                CollectChildTShapes(objChild, arrList, fTest)
            End If
        Next
    End Sub

#End Region

#Region "Cabinets"

    ''' <summary>The nearest cabinet tree shape holding the tree shape (itself included), or Nothing.</summary>
    Public Function GetCabinetAssembly(ByVal objTShape As Object) As Object
        Return GetTShapeCabinetAssembly(objTShape, False)
    End Function

    ''' <summary>The outermost cabinet tree shape holding the tree shape (itself included), or Nothing.</summary>
    Public Function GetMainTShapeCabinetAssembly(ByVal objTShape As Object) As Object
        Return GetTShapeCabinetAssembly(objTShape, True)
    End Function

    Public Function GetMainCabinetAssembly(ByVal objTShape As Object) As Object
        Return GetTShapeCabinetAssembly(objTShape, True)
    End Function

    ''' <summary>The nearest (bMain False) or outermost (bMain True) cabinet tree shape holding the tree shape.</summary>
    Public Function GetTShapeCabinetAssembly(ByVal objTShape As Object, ByVal bMain As Boolean) As Object
        Dim objFound As Object = Nothing
        Dim objAct As Object = objTShape
        Do While objAct IsNot Nothing
            If IsAssemblyCabinet(objAct.instanceshape) Then
                objFound = objAct
                If Not bMain Then Exit Do
            End If
            objAct = GetParentTShape(objAct)
        Loop
        Return objFound
    End Function

    ''' <summary>The mirror state of the nearest mirrored parent of the tree shape (itself included), 0 when none is mirrored.</summary>
    Public Function AreThereParentMirrored(ByVal objTShape As Object) As Integer
        Dim objAct As Object = objTShape
        Do While objAct IsNot Nothing
            Try
                Dim objPositions As Object = objAct.instanceshape.Components(EyeShapeComponentTypes.triPosition)
                If objPositions.Count > 0 Then
                    Dim iMirror As Integer = CInt(objPositions.Item(1).Variable(EyePositionAndAnchorComponentVariables.triMirror).Value)
                    If iMirror <> 0 Then Return iMirror
                End If
            Catch ex As Exception
            End Try
            objAct = GetParentTShape(objAct)
        Loop
        Return 0
    End Function

    ''' <summary>Closes every drawer assembly below the shape: their parameter "Open" goes to 0.</summary>
    Public Sub CloseAllDrawersInTheAssembly(ByVal objShape As Object)
        CloseAssemblies(objShape, AddressOf IsDrawersAssembly)
    End Sub

    ''' <summary>Closes every door assembly below the shape: their parameter "Open" goes to 0.</summary>
    Public Sub CloseAllDoorsInTheAssembly(ByVal objShape As Object)
        CloseAssemblies(objShape, AddressOf IsDoorsAssembly)
    End Sub

    ' objShape is a shape or a tree shape (the page's root shape, as the callers pass it).
    Private Sub CloseAssemblies(ByVal objShape As Object, ByVal fTest As Func(Of Object, Boolean))
        Dim objTShape As Object = If(IsTreeShape(objShape), objShape, XFormShapeToTreeShape(objShape))
        If objTShape Is Nothing Then Return
        CloseAssembliesIn(objTShape.childshapes, fTest)
    End Sub

    Private Sub CloseAssembliesIn(ByVal objChildShapes As Object, ByVal fTest As Func(Of Object, Boolean))
        For i As Integer = 1 To objChildShapes.Count
            Dim objChild As Object = objChildShapes.Item(i)
            If fTest(objChild.instanceshape) Then SetParameterValue(objChild.instanceshape, "Open", 0)
            CloseAssembliesIn(objChild.childshapes, fTest)
        Next
    End Sub

    ' Sets a parameter that exists; a shape without it is left alone.
    Private Sub SetParameterValue(ByVal objShape As Object, ByVal strName As String, ByVal dValue As Double)
        Dim objParameters As Object = objShape.Components(EyeShapeComponentTypes.triParameters)
        For iComp As Integer = 1 To objParameters.Count
            Dim objParams As Object = objParameters.Item(iComp)
            For i As Integer = 1 To objParams.NumberOfParameters
                Dim lID As Long = objParams.GetParameterAt(i)
                If String.Equals(CStr(objParams.ParameterName(lID)), strName, StringComparison.OrdinalIgnoreCase) Then
                    objParams.ParameterValue(lID) = dValue
                    Return
                End If
            Next
        Next
    End Sub

#End Region

End Module
