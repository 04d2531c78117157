''' <summary>
''' Orders hardware configurations by ascending Length, then by ascending Thickness, as the
''' configuration search of PlaceHWComponents expects.
''' </summary>
Public Class HWConfigComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim cX As HWConfiguration = CType(x, HWConfiguration)
        Dim cY As HWConfiguration = CType(y, HWConfiguration)
        Dim iRet As Integer = cX.Length.CompareTo(cY.Length)
        If iRet = 0 Then iRet = cX.Thickness.CompareTo(cY.Thickness)
        Return iRet
    End Function

End Class
