Imports System.IO
Imports HostScene
Imports IronCADHost
Imports interop.ValvaVik

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host stand-in started on the sample scene (a cabinet with panels and a hinge): it
''' registers its application as the running host, which the query layer's constructor finds
''' through GetObject.
''' </summary>
Friend Class SampleHost
    Implements IDisposable

    Public Sub New()
        UseOwnRegistry()
        Host.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cabinet.scene.xml"))
    End Sub

    Public Function El(name As String) As SceneElement
        Return Host.Find(name)
    End Function

    ''' <summary>The first variable component of the element's shape (markers and numbers).</summary>
    Public Function Vars(name As String) As Object
        Return El(name).Shape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
    End Function

    Public Function Attr(elName As String, setName As String, name As String) As Object
        Dim cSet As IZAttributeSet = El(elName).AttributeMgr.GetAttributeSet(setName)
        If cSet Is Nothing Then Return Nothing
        Try
            Return cSet.Item(name).AttributeValue
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Stop()
    End Sub
End Class
