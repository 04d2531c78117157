Imports System.IO
Imports IronCADHost
Imports HostScene

''' <summary>
''' Starts the host stand-in on a sample scene of 015_SollaTra for one test, and closes it and
''' every window the test left open afterwards.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Protected ReadOnly App As SceneApp

    Protected Sub New(Optional ByVal strScene As String = "hardware.scene.xml")
        ' The host finds the add-in classes among the loaded assemblies.
        Dim tAddIn As Type = GetType(Global.SollaTra.Hardware)
        TestLibrary.Use()
        App = Host.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strScene))
    End Sub

    ''' <summary>The element of the active scene with this name.</summary>
    Protected Function Elem(ByVal strName As String) As SceneElement
        Return Host.Find(strName)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        StopHost()
    End Sub

End Class
