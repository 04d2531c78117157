' Stand-in for JalsarioMain.Utils (see Utils.vb): marker shapes that the hardware placement shows
' in the scene (the assembly that gathers placed hardware, arrows, the origin marker). They are
' made as elements of the host stand-in's scene, beside (or inside) the shape given: arrows are thin
' boxes along their Z axis, the origin marker an assembly of three such boxes along X, Y and Z.
' Sizes are given in millimetres, as the automation objects count; elements count in metres.
Imports interop.ValvaVik
Imports HostScene

Partial Public Module Utils

    ''' <summary>
    ''' A new empty hardware assembly beside the part's shape, to hold the hardware placed on it (in
    ''' its group component): a variable component marks it (name 0 "JalsarioEng", name 1
    ''' "HWAssembly"), as the hardware readers look for it.
    ''' </summary>
    Public Function CreateElementsAssembly(ByVal objPartShape As Object) As Object
        Dim cPart As SceneElement = ICAOCommon.SceneUtils.ElementOf(objPartShape)
        Dim cAssembly As New SceneElement(eZElementType.Z_ELEMENT_ASSEMBLY, "HW Elements")
        cPart.Doc.Add(cPart.Parent, cAssembly)
        Dim objShape As Object = cAssembly.Shape
        Dim objVariable As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "JalsarioEng"
        objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWAssembly"
        Return objShape
    End Function

    ''' <summary>An arrow (dWidth wide, dLength long, colour lRGB) beside the part's shape.</summary>
    Public Function CreateArrowShape(ByVal objPartShape As Object, ByVal dWidth As Double, ByVal dLength As Double, ByVal lRGB As Integer) As Object
        Dim cPart As SceneElement = ICAOCommon.SceneUtils.ElementOf(objPartShape)
        Return NewMarkerPart(cPart.Doc, cPart.Parent, "Arrow", dWidth, dLength, 3, lRGB).Shape
    End Function

    ''' <summary>An arrow inside the hardware assembly, standing for hardware not yet chosen.</summary>
    Public Function CreatePreviewArrowHWShape(ByVal objAssembly As Object, ByVal dWidth As Double, ByVal dLength As Double, ByVal lRGB As Integer) As Object
        Dim cAssembly As SceneElement = ICAOCommon.SceneUtils.ElementOf(objAssembly)
        Return NewMarkerPart(cAssembly.Doc, cAssembly, "Preview Arrow", dWidth, dLength, 3, lRGB).Shape
    End Function

    ''' <summary>A marker of the placement origin (three axes dWidth thick, dLength long) beside the part's shape.</summary>
    Public Function CreateOriginVertexShape(ByVal objPartShape As Object, ByVal dWidth As Double, ByVal dLength As Double) As Object
        Dim cPart As SceneElement = ICAOCommon.SceneUtils.ElementOf(objPartShape)
        Dim cOrigin As New SceneElement(eZElementType.Z_ELEMENT_ASSEMBLY, "Origin")
        cPart.Doc.Add(cPart.Parent, cOrigin)
        NewMarkerPart(cPart.Doc, cOrigin, "Axis X", dWidth, dLength, 1, RGB(255, 0, 0))
        NewMarkerPart(cPart.Doc, cOrigin, "Axis Y", dWidth, dLength, 2, RGB(0, 255, 0))
        NewMarkerPart(cPart.Doc, cOrigin, "Axis Z", dWidth, dLength, 3, RGB(0, 0, 255))
        Return cOrigin.Shape
    End Function

    ' A thin box part dLength long along the axis (1 X, 2 Y, 3 Z), its colour kept in its variables.
    Private Function NewMarkerPart(ByVal cDoc As SceneDoc, ByVal cParent As SceneElement, ByVal strName As String, ByVal dWidth As Double, ByVal dLength As Double, ByVal iAxis As Integer, ByVal lRGB As Integer) As SceneElement
        Dim cMarker As New SceneElement(eZElementType.Z_ELEMENT_PART, strName)
        cMarker.Size = New Double() {dWidth / 1000, dWidth / 1000, dWidth / 1000}
        cMarker.Size(iAxis - 1) = dLength / 1000
        cDoc.Add(cParent, cMarker)
        Dim objVariable As Object = cMarker.Shape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "Marker"
        objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = lRGB
        Return cMarker
    End Function

End Module
