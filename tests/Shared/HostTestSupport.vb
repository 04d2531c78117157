Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' What the Visual Basic test projects share (each links this file): a registry of their own
''' under Mono, the open form of a type, the texts of the message boxes an action shows, and the
''' end of a test's host.
''' </summary>
Public Module HostTestSupport

    Private m_bOwnRegistry As Boolean

    ''' <summary>
    ''' Under Mono the current user's registry is one folder for every process of the user; the
    ''' tests keep theirs beside them, so that other test runs don't change their settings.
    ''' </summary>
    Public Sub UseOwnRegistry()
        If m_bOwnRegistry Then Return
        m_bOwnRegistry = True
        Dim tKeyHandler As Type = GetType(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")
        If tKeyHandler Is Nothing Then Return
        Dim fStore = tKeyHandler.GetField("user_store", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        If fStore IsNot Nothing Then fStore.SetValue(Nothing, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry"))
    End Sub

    ''' <summary>The open form of this type, Nothing when none is open.</summary>
    Public Function OpenForm(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ''' <summary>
    ''' Runs the action and answers the message boxes it shows with their first button; returns
    ''' the texts they showed.
    ''' </summary>
    Public Function CaptureMessages(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           texts.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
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

    ''' <summary>Closes every window the test left open and stops the host.</summary>
    Public Sub StopHost()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f Is IronCADHost.Host.Frame Then f.Close()
        Next
        IronCADHost.Host.Stop()
    End Sub

End Module
