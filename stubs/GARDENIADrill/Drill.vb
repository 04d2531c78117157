' Stand-in for the maker's drill library (GARDENIADrill.Drill, also named OKEDrill.Drill). Hardware
' models carry drill features: features whose name contains "DRILL" (e.g. "HWDrill_1"), boxes
' whose local Z axis is the drill axis and whose X size is the diameter, showing where the hardware
' needs a hole. Drilling cuts, into each part such a feature goes through, a hole: a subtracting
' feature of the part named "HOLE_HWDRILL_<n>", the piece of the drill axis inside the part, marked
' in its variable component with names 0 "IPRODrill", 1 "HWDrillHole", 2 the cabinet path, and
' numbers 0 = tsid of the hardware part whose feature made it, 1 = system id of the hardware
' assembly, 21 = diameter, 22 = depth (in millimetres). The scene is the host stand-in's
' (HostScene), whose lengths are metres.
Imports DordaTra
Imports interop.ValvaVik
Imports HostScene

Public Class Drill

    Private Const HOLE_PREFIX As String = "HOLE_HWDRILL"
    Private Const EPS As Double = 0.0000001

    Private m_iNumHoles As Integer

    ''' <summary>Holes cut by the last ApplyDrills or StartDrillElaborationToTShape.</summary>
    Public ReadOnly Property NumHoles As Integer
        Get
            Return m_iNumHoles
        End Get
    End Property

    ''' <summary>
    ''' Cuts into the part the holes of the hardware's drill features that go through it, after
    ''' removing the holes this hardware had cut there before. strCabPath (system ids of the
    ''' cabinet path) is kept with the holes. Returns the number of holes cut.
    ''' </summary>
    Public Function ApplyDrills(ByVal objTShapePart As Object, ByVal objTShapeHW As Object, ByVal strCabPath As String) As Integer
        m_iNumHoles = 0
        Dim cPart As SceneElement = ElementOf(objTShapePart)
        Dim cHW As SceneElement = ElementOf(objTShapeHW)
        If cPart Is Nothing OrElse cHW Is Nothing Then Return 0
        Return DrillPart(cPart, cHW, strCabPath)
    End Function

    ''' <summary>
    ''' Drills every part below the tree shape (the tree shape itself when it is a part, the whole
    ''' scene for the page's root shape) with all the hardware of the scene. Returns the holes cut.
    ''' </summary>
    Public Function StartDrillElaborationToTShape(ByVal objTShape As Object) As Integer
        m_iNumHoles = 0
        Dim cTop As SceneElement = ElementOf(objTShape)
        If cTop Is Nothing OrElse cTop.Doc Is Nothing Then Return 0
        Dim cHardware As List(Of SceneElement) = HardwareAssemblies(cTop.Doc.Root)
        Dim iHoles As Integer = 0
        For Each cPart As SceneElement In PartsBelow(cTop)
            For Each cHW As SceneElement In cHardware
                iHoles += DrillPart(cPart, cHW, "")
            Next
        Next
        m_iNumHoles = iHoles
        Return iHoles
    End Function

    ''' <summary>Removes every hardware hole of the parts below the tree shape (itself included).</summary>
    Public Sub RemoveDrillHoles(ByVal objTShape As Object)
        Dim cTop As SceneElement = ElementOf(objTShape)
        If cTop Is Nothing Then Return
        For Each cPart As SceneElement In PartsBelow(cTop)
            For Each cHole As SceneElement In HolesOf(cPart)
                cHole.Remove()
            Next
        Next
    End Sub

    ''' <summary>Removes, in the whole scene, the holes that this hardware component (or a part in it) cut.</summary>
    Public Sub RemoveDrillHolesCreatedByTShape(ByVal objTShapeHWComponent As Object)
        Dim cComponent As SceneElement = ElementOf(objTShapeHWComponent)
        If cComponent Is Nothing OrElse cComponent.Doc Is Nothing Then Return
        Dim cIDs As New HashSet(Of Integer)
        cIDs.Add(cComponent.Id)
        For Each cChild As SceneElement In cComponent.Descendants()
            cIDs.Add(cChild.Id)
        Next
        For Each cPart As SceneElement In PartsBelow(cComponent.Doc.Root)
            For Each cHole As SceneElement In HolesOf(cPart)
                If cIDs.Contains(HoleNumber(cHole, 0)) Then cHole.Remove()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Removes, in the part (and the parts below it), the holes of the hardware assembly with
    ''' that system id and the holes whose hardware part no longer exists.
    ''' </summary>
    Public Sub RemoveUnusedDrillShapes(ByVal objTShapePart As Object, ByVal lHWSystemID As Int64)
        Dim cTop As SceneElement = ElementOf(objTShapePart)
        If cTop Is Nothing OrElse cTop.Doc Is Nothing Then Return
        For Each cPart As SceneElement In PartsBelow(cTop)
            For Each cHole As SceneElement In HolesOf(cPart)
                If HoleNumber(cHole, 1) = lHWSystemID OrElse cTop.Doc.Find(HoleNumber(cHole, 0)) Is Nothing Then cHole.Remove()
            Next
        Next
    End Sub

#Region "Drilling"

    Private Function DrillPart(ByVal cPart As SceneElement, ByVal cHW As SceneElement, ByVal strCabPath As String) As Integer
        If cPart.Size Is Nothing OrElse cPart.Suppressed Then Return 0
        Dim cHWIDs As New HashSet(Of Integer)
        cHWIDs.Add(cHW.Id)
        For Each cChild As SceneElement In cHW.Descendants()
            cHWIDs.Add(cChild.Id)
        Next
        For Each cHole As SceneElement In HolesOf(cPart)
            If cHWIDs.Contains(HoleNumber(cHole, 0)) Then cHole.Remove()
        Next
        Dim iHoles As Integer = 0
        For Each cFeature As SceneElement In DrillFeatures(cHW)
            If CutHole(cPart, cFeature, cHW, strCabPath) Then iHoles += 1
        Next
        m_iNumHoles += iHoles
        Return iHoles
    End Function

    ' Cuts the hole of one drill feature into the part when its axis passes through the part's box.
    Private Function CutHole(ByVal cPart As SceneElement, ByVal cFeature As SceneElement, ByVal cHW As SceneElement, ByVal strCabPath As String) As Boolean
        Dim dSize() As Double = cFeature.Size
        Dim dDiameter As Double = dSize(0)
        ' The drill axis in the part's frame.
        Dim cToPart As ZMathMatrix = cFeature.GlobalTransform()
        cToPart.MultiplyBy(cPart.GlobalTransform().Inverse())
        Dim ax As Double = dSize(0) / 2, ay As Double = dSize(1) / 2, az As Double = 0
        Dim bx As Double = ax, by As Double = ay, bz As Double = dSize(2)
        cToPart.TransformPoint(ax, ay, az)
        cToPart.TransformPoint(bx, by, bz)
        ' The piece of the axis inside the part's box [0, size] (Liang-Barsky clipping).
        Dim dA() As Double = {ax, ay, az}
        Dim dD() As Double = {bx - ax, by - ay, bz - az}
        Dim t0 As Double = 0, t1 As Double = 1
        For i As Integer = 0 To 2
            If Math.Abs(dD(i)) < EPS Then
                If dA(i) < -EPS OrElse dA(i) > cPart.Size(i) + EPS Then Return False
            Else
                Dim ta As Double = (0 - dA(i)) / dD(i)
                Dim tb As Double = (cPart.Size(i) - dA(i)) / dD(i)
                t0 = Math.Max(t0, Math.Min(ta, tb))
                t1 = Math.Min(t1, Math.Max(ta, tb))
            End If
        Next
        Dim dAxisLength As Double = Math.Sqrt(dD(0) ^ 2 + dD(1) ^ 2 + dD(2) ^ 2)
        Dim dDepth As Double = (t1 - t0) * dAxisLength
        If dDepth <= EPS Then Return False

        ' The hole's frame: Z along the axis, its origin so that (d/2, d/2, 0) is the entry point.
        Dim zx As Double = dD(0) / dAxisLength, zy As Double = dD(1) / dAxisLength, zz As Double = dD(2) / dAxisLength
        Dim xx As Double, xy As Double, xz As Double
        If Math.Abs(zx) < 0.9 Then
            xx = 0 : xy = zz : xz = -zy
        Else
            xx = -zz : xy = 0 : xz = zx
        End If
        Dim dLen As Double = Math.Sqrt(xx * xx + xy * xy + xz * xz)
        xx /= dLen : xy /= dLen : xz /= dLen
        Dim yx As Double = zy * xz - zz * xy, yy As Double = zz * xx - zx * xz, yz As Double = zx * xy - zy * xx
        Dim ex As Double = dA(0) + t0 * dD(0), ey As Double = dA(1) + t0 * dD(1), ez As Double = dA(2) + t0 * dD(2)
        Dim r As Double = dDiameter / 2
        Dim cPosition As New ZMathMatrix(New Double() {
            xx, yx, zx, ex - r * xx - r * yx,
            xy, yy, zy, ey - r * xy - r * yy,
            xz, yz, zz, ez - r * xz - r * yz,
            0, 0, 0, 1})

        Dim cHole As New SceneElement(eZElementType.Z_ELEMENT_FEATURE, HOLE_PREFIX & "_" & NextHoleNumber(cPart))
        cHole.Operation = eZOperationType.Z_SUBTRACT
        cHole.Size = New Double() {dDiameter, dDiameter, dDepth}
        cHole.Position = cPosition
        cPart.Doc.Add(cPart, cHole)
        Dim objVariable As Object = cHole.Shape.Components(EyeShapeComponentTypes.triVariable).Add
        objVariable.Variable(EyeVariableComponentVariables.triName, 0).Value = "IPRODrill"
        objVariable.Variable(EyeVariableComponentVariables.triName, 1).Value = "HWDrillHole"
        objVariable.Variable(EyeVariableComponentVariables.triName, 2).Value = strCabPath
        objVariable.Variable(EyeVariableComponentVariables.triNumber, 0).Value = OwnerPart(cFeature).Id
        objVariable.Variable(EyeVariableComponentVariables.triNumber, 1).Value = cHW.Id
        objVariable.Variable(EyeVariableComponentVariables.triNumber, 21).Value = dDiameter * 1000
        objVariable.Variable(EyeVariableComponentVariables.triNumber, 22).Value = dDepth * 1000
        Return True
    End Function

#End Region

#Region "Scene"

    Private Shared Function ElementOf(ByVal obj As Object) As SceneElement
        Return ICAOCommon.SceneUtils.ElementOf(obj)
    End Function

    ' The part (or the element itself) that a drill feature belongs to.
    Private Shared Function OwnerPart(ByVal cFeature As SceneElement) As SceneElement
        Dim cAct As SceneElement = cFeature
        Do While cAct IsNot Nothing AndAlso Not cAct.IsPart
            cAct = cAct.Parent
        Loop
        If cAct Is Nothing Then Return cFeature
        Return cAct
    End Function

    ' The drill features of a hardware model: named "…DRILL…", not suppressed, with a size.
    Private Shared Function DrillFeatures(ByVal cHW As SceneElement) As List(Of SceneElement)
        Dim cList As New List(Of SceneElement)
        For Each cElement As SceneElement In New SceneElement() {cHW}.Concat(cHW.Descendants())
            Dim strName As String = If(cElement.Name, "").ToUpper
            If strName.Contains("DRILL") AndAlso Not strName.StartsWith(HOLE_PREFIX) AndAlso Not cElement.Suppressed AndAlso cElement.Size IsNot Nothing Then
                cList.Add(cElement)
            End If
        Next
        Return cList
    End Function

    ' The parts below an element (the element itself when it is a part), hardware assemblies left out.
    Private Shared Function PartsBelow(ByVal cTop As SceneElement) As List(Of SceneElement)
        Dim cList As New List(Of SceneElement)
        CollectParts(cTop, cList)
        Return cList
    End Function

    Private Shared Sub CollectParts(ByVal cElement As SceneElement, ByVal cList As List(Of SceneElement))
        If cElement.IsPart Then
            cList.Add(cElement)
            Return
        End If
        If cElement.ElementType = eZElementType.Z_ELEMENT_ASSEMBLY AndAlso Utils.IsAssemblyHW(cElement.Shape) Then Return
        For Each cChild As SceneElement In cElement.Children
            CollectParts(cChild, cList)
        Next
    End Sub

    Private Shared Function HardwareAssemblies(ByVal cRoot As SceneElement) As List(Of SceneElement)
        Dim cList As New List(Of SceneElement)
        For Each cElement As SceneElement In cRoot.Descendants()
            If cElement.ElementType = eZElementType.Z_ELEMENT_ASSEMBLY AndAlso Not cElement.Suppressed AndAlso Utils.IsAssemblyHW(cElement.Shape) Then cList.Add(cElement)
        Next
        Return cList
    End Function

    ' The hardware holes of a part (its features named …HOLE_HWDRILL… and marked as drill holes; the
    ' CAM export may have put "OKENOT " before the name).
    Private Shared Function HolesOf(ByVal cPart As SceneElement) As List(Of SceneElement)
        Dim cList As New List(Of SceneElement)
        For Each cChild As SceneElement In cPart.Children
            If cChild.ElementType <> eZElementType.Z_ELEMENT_FEATURE Then Continue For
            If Not If(cChild.Name, "").ToUpper.Contains(HOLE_PREFIX) Then Continue For
            Dim strKind As String = HoleName(cChild, 1)
            If strKind = "HWDrillHole" OrElse strKind = "PRODrillHole" Then cList.Add(cChild)
        Next
        Return cList
    End Function

    ' One more than the highest number of the part's holes (…HOLE_HWDRILL_<n>).
    Private Shared Function NextHoleNumber(ByVal cPart As SceneElement) As Integer
        Dim iMax As Integer = 0
        For Each cHole As SceneElement In HolesOf(cPart)
            Dim iNumber As Integer
            If Integer.TryParse(cHole.Name.Substring(cHole.Name.ToUpper.IndexOf(HOLE_PREFIX) + HOLE_PREFIX.Length).TrimStart("_"c), iNumber) Then iMax = Math.Max(iMax, iNumber)
        Next
        Return iMax + 1
    End Function

    Private Shared Function HoleName(ByVal cHole As SceneElement, ByVal iIndex As Integer) As String
        Dim objVariables As Object = cHole.Shape.Components(EyeShapeComponentTypes.triVariable)
        If objVariables.Count = 0 Then Return ""
        Return CStr(objVariables.Item(1).Variable(EyeVariableComponentVariables.triName, iIndex).Value)
    End Function

    Private Shared Function HoleNumber(ByVal cHole As SceneElement, ByVal iIndex As Integer) As Long
        Dim objVariables As Object = cHole.Shape.Components(EyeShapeComponentTypes.triVariable)
        If objVariables.Count = 0 Then Return 0
        Return CLng(Val(CStr(objVariables.Item(1).Variable(EyeVariableComponentVariables.triNumber, iIndex).Value)))
    End Function

#End Region

End Class
