' Stand-in for the maker's panel library (see PanelBase.vb): a material data file of the panel
' library, Panels\<kind>\<category>\<name>.dat, made of sections "[Name]" followed by value lines
' up to a blank line. [Price] holds either one price or rows "thickness;price" in ascending
' thickness; [UM], [Discard] and [GrainDirection] hold one number each.
Imports System.Globalization

Friend Class MaterialData

    Private ReadOnly m_cSections As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

    ''' <summary>The data file of a material, Nothing when there is none.</summary>
    Public Shared Function Read(ByVal strKind As String, ByVal strCategory As String, ByVal strName As String) As MaterialData
        Dim strFile As String = Utils.GetPanelFolder() & strKind & "\"
        If strCategory <> "" Then strFile &= strCategory & "\"
        strFile &= strName & ".dat"
        If Path.DirectorySeparatorChar <> "\"c Then strFile = strFile.Replace("\"c, Path.DirectorySeparatorChar)
        If Not File.Exists(strFile) Then Return Nothing
        Dim cData As New MaterialData
        Dim cLines As List(Of String) = Nothing
        For Each strLine As String In File.ReadAllLines(strFile)
            Dim strText As String = strLine.Trim
            If strText.StartsWith("[") AndAlso strText.EndsWith("]") Then
                cLines = New List(Of String)
                cData.m_cSections(strText.Substring(1, strText.Length - 2)) = cLines
            ElseIf strText = "" Then
                cLines = Nothing
            ElseIf cLines IsNot Nothing AndAlso Not strText.StartsWith("#") Then
                cLines.Add(strText)
            End If
        Next
        Return cData
    End Function

    Private Function FirstLine(ByVal strSection As String) As String
        Dim cLines As List(Of String) = Nothing
        If Not m_cSections.TryGetValue(strSection, cLines) OrElse cLines.Count = 0 Then Return Nothing
        Return cLines(0)
    End Function

    Public Function IntValue(ByVal strSection As String, ByVal iDefault As Integer) As Integer
        Dim strLine As String = FirstLine(strSection)
        If strLine Is Nothing Then Return iDefault
        Return CInt(Val(strLine))
    End Function

    Public Function DoubleValue(ByVal strSection As String, ByVal dDefault As Double) As Double
        Dim strLine As String = FirstLine(strSection)
        If strLine Is Nothing Then Return dDefault
        Return Val(strLine.Replace(",", "."))
    End Function

    ''' <summary>The price of the thickest row not thicker than dThickness (the first row when all are thicker).</summary>
    Public Function PriceForThickness(ByVal dThickness As Double) As Double
        Dim cLines As List(Of String) = Nothing
        If Not m_cSections.TryGetValue("Price", cLines) OrElse cLines.Count = 0 Then Return 0
        Dim dPrice As Double = 0
        For i As Integer = 0 To cLines.Count - 1
            Dim strFields() As String = cLines(i).Split(";"c)
            If strFields.Length < 2 Then Return Val(strFields(0).Replace(",", "."))
            If i > 0 AndAlso Val(strFields(0).Replace(",", ".")) > dThickness Then Exit For
            dPrice = Val(strFields(1).Replace(",", "."))
        Next
        Return dPrice
    End Function

End Class
