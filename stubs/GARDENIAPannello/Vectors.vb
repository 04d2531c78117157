' Stand-in for the maker's panel library (see PanelBase.vb): vectors of the host's helper library.

Friend Module Vectors

    Friend Function NewVector(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) As Object
        Throw New NotImplementedException("waits for the host's ICAOCommon")
    End Function

End Module
