' Stand-in for the maker's panel library (see PanelBase.vb): reading and writing the named values of
' an attribute set of a host element. Values are kept as text, numbers with a dot as decimal mark.
Imports System.Globalization

Friend Class AttributeStore

    Private ReadOnly m_cSet As Object

    Private Sub New(ByVal cSet As Object)
        m_cSet = cSet
    End Sub

    ''' <summary>The set of the element with that name, Nothing when there is none.</summary>
    Public Shared Function Open(ByVal cIZElement As Object, ByVal strName As String) As AttributeStore
        If cIZElement Is Nothing Then Return Nothing
        Dim cSet As Object = Nothing
        Try
            cSet = cIZElement.AttributeMgr.GetAttributeSet(strName)
        Catch ex As Exception
        End Try
        If cSet Is Nothing Then Return Nothing
        Return New AttributeStore(cSet)
    End Function

    ''' <summary>The set of the element with that name, created when there is none.</summary>
    Public Shared Function OpenOrCreate(ByVal cIZElement As Object, ByVal strName As String) As AttributeStore
        Dim cStore As AttributeStore = Open(cIZElement, strName)
        If cStore IsNot Nothing Then Return cStore
        Return New AttributeStore(cIZElement.AttributeMgr.CreateAttributeSet(strName))
    End Function

    Public Function GetText(ByVal strName As String, ByVal strDefault As String) As String
        Try
            Dim cAttribute As Object = m_cSet.Item(strName)
            If cAttribute Is Nothing Then Return strDefault
            Dim objValue As Object = cAttribute.AttributeValue
            If objValue Is Nothing Then Return strDefault
            Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return strDefault
        End Try
    End Function

    Public Function GetDouble(ByVal strName As String, ByVal dDefault As Double) As Double
        Dim dValue As Double
        If Double.TryParse(GetText(strName, "").Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, dValue) Then Return dValue
        Return dDefault
    End Function

    Public Function GetInteger(ByVal strName As String, ByVal iDefault As Integer) As Integer
        Return CInt(Math.Round(GetDouble(strName, iDefault)))
    End Function

    Public Function GetBoolean(ByVal strName As String, ByVal bDefault As Boolean) As Boolean
        Dim strText As String = GetText(strName, "")
        Dim bValue As Boolean
        If Boolean.TryParse(strText, bValue) Then Return bValue
        Dim dValue As Double
        If Double.TryParse(strText, NumberStyles.Float, CultureInfo.InvariantCulture, dValue) Then Return dValue <> 0
        Return bDefault
    End Function

    ''' <summary>Writes a value, replacing the one the set held.</summary>
    Public Sub SetValue(ByVal strName As String, ByVal objValue As Object)
        Dim strText As String = Convert.ToString(objValue, CultureInfo.InvariantCulture)
        Dim cAttribute As Object = Nothing
        Try
            cAttribute = m_cSet.Item(strName)
        Catch ex As Exception
        End Try
        If cAttribute Is Nothing Then
            m_cSet.Add(strName, strText, False)
        Else
            cAttribute.AttributeValue = strText
        End If
    End Sub

End Class
