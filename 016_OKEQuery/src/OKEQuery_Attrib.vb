Option Explicit On
Imports interop.ValvaVik

Partial Public Class OKEQuery
    ''' <summary>
    ''' Returns the value of the named attribute of the set, or Nothing when it is missing.
    ''' </summary>
    Private Function GetAttrib(cIZAttrSet As IZAttributeSet, strAttrName As String) As Object
        Dim objValue As Object = Nothing
        Try
            Dim cIZAttr As IZAttribute = cIZAttrSet.Item(strAttrName)
            If Not IsNothing(cIZAttr) Then
                objValue = cIZAttr.AttributeValue
            End If
        Catch ex As Exception
        End Try
        Return objValue
    End Function
    ''' <summary>
    ''' Overwrites the value of the named attribute of the set, or adds the attribute when it is
    ''' missing.
    ''' </summary>
    Private Sub SetAttrib(cIZAttrSet As IZAttributeSet, strAttrName As String, objValue As Object)
        Dim cIZAttr As IZAttribute = Nothing
        Try
            cIZAttr = cIZAttrSet.Item(strAttrName)
        Catch ex As Exception
        End Try
        If Not IsNothing(cIZAttr) Then
            cIZAttr.AttributeValue = objValue
        Else
            cIZAttrSet.Add(strAttrName, objValue, False)
        End If
    End Sub
End Class
