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
        ' The sample's parts are Parasolid parts: their bodies measure in metres.
        For Each e As SceneElement In App.ActiveSceneDoc.Root.Descendants()
            If e.IsPart Then
                If e.ShapeData Is Nothing Then e.ShapeData = New ShapeData
                e.ShapeData.KernelType = DordaTra.EyeShapeKernelTypes.triParasolid
            End If
        Next
    End Sub

    ''' <summary>The element of the active scene with this name.</summary>
    Protected Function Elem(ByVal strName As String) As SceneElement
        Return Host.Find(strName)
    End Function

    ''' <summary>The open form of this type, Nothing when none is open.</summary>
    Protected Shared Function OpenForm(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ''' <summary>
    ''' Runs the action and answers the message boxes it shows with their first button; returns
    ''' the texts they showed.
    ''' </summary>
    Protected Shared Function CaptureMessages(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           texts.Add(GetMessageText(f))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    Private Shared Function GetMessageText(ByVal f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi Is Nothing Then Return ""
        Return CStr(fi.GetValue(f))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f Is Host.Frame Then f.Close()
        Next
        Host.Stop()
    End Sub

End Class
