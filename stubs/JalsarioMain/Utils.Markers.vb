' Stand-in for JalsarioMain.Utils (see Utils.vb): marker shapes that the hardware placement shows
' in the scene (the assembly that gathers placed hardware, arrows, the origin marker).

Partial Public Module Utils

    ''' <summary>A new empty assembly beside the part's shape, to hold the hardware placed on it.</summary>
    Public Function CreateElementsAssembly(ByVal objPartShape As Object) As Object
        Throw New NotImplementedException("CreateElementsAssembly: waits for the host stand-in")
    End Function

    ''' <summary>An arrow (shaft of width dWidth, length dLength, colour lRGB) beside the part's shape.</summary>
    Public Function CreateArrowShape(ByVal objPartShape As Object, ByVal dWidth As Double, ByVal dLength As Double, ByVal lRGB As Integer) As Object
        Throw New NotImplementedException("CreateArrowShape: waits for the host stand-in")
    End Function

    ''' <summary>An arrow inside the hardware assembly, standing for hardware not yet chosen.</summary>
    Public Function CreatePreviewArrowHWShape(ByVal objAssembly As Object, ByVal dWidth As Double, ByVal dLength As Double, ByVal lRGB As Integer) As Object
        Throw New NotImplementedException("CreatePreviewArrowHWShape: waits for the host stand-in")
    End Function

    ''' <summary>A marker of the placement origin (three small axes) beside the part's shape.</summary>
    Public Function CreateOriginVertexShape(ByVal objPartShape As Object, ByVal dWidth As Double, ByVal dLength As Double) As Object
        Throw New NotImplementedException("CreateOriginVertexShape: waits for the host stand-in")
    End Function

End Module
