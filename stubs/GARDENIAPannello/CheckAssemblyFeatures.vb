' Stand-in for the maker's panel library (see PanelBase.vb): the check of the scene run before a
' bill of materials or an export.

Public Class CheckAssemblyFeatures

    ''' <summary>
    ''' Walks the scene below the root shape and removes the assemblies that hold nothing (they
    ''' would make empty entries in a bill of materials or an export). Returns True when the scene
    ''' had none, False when some were removed.
    ''' </summary>
    Public Shared Function CheckSceneAndFixesEmptyAssemblies(ByVal objRootShape As Object) As Boolean
        Dim cEmpty As New List(Of Object)
        CollectEmptyAssemblies(objRootShape.childshapes, cEmpty)
        For Each objTShape As Object In cEmpty
            Dim cIZElement As Object = Utils.XFormTShapeToIZElement(objTShape)
            If cIZElement IsNot Nothing Then cIZElement.Remove()
        Next
        Return cEmpty.Count = 0
    End Function

    Private Shared Sub CollectEmptyAssemblies(ByVal objChildShapes As Object, ByVal cEmpty As List(Of Object))
        For i As Integer = 1 To objChildShapes.Count
            Dim objTShape As Object = objChildShapes.Item(i)
            If objTShape.instanceshape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                If objTShape.childshapes.Count = 0 Then
                    cEmpty.Add(objTShape)
                Else
                    CollectEmptyAssemblies(objTShape.childshapes, cEmpty)
                End If
            End If
        Next
    End Sub

End Class
