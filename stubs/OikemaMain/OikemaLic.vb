' Stand-in for OikemaMain.OikemaLic: the maker's licence verifier under its other name. The one
' implementation is JalsarioMain.JalsarioLic, which refuses every licence.

Public Class OikemaLic
    Inherits JalsarioMain.JalsarioLic

End Class
