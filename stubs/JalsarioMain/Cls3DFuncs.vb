' Stand-in for JalsarioMain.Cls3DFuncs, the maker's class of 3D helper functions. The add-ins only
' import it; none of its members is called, so it holds none.

Public Class Cls3DFuncs

End Class
