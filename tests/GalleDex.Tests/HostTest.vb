Imports Microsoft.Win32
Imports IronCADHost
Imports HostScene

' The tests share the host's static state and the library settings: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the host stand-in on its sample cabinet scene for one test, with the library settings
''' (registry value LibDir that JalsarioMain reads) pointed at a fresh copy of the sample element
''' library; closes the host and every window the test left open afterwards.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Protected Shared ReadOnly BinFolder As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared m_bOwnRegistry As Boolean

    Protected ReadOnly App As SceneApp
    ''' <summary>The copy of the sample library the test works on.</summary>
    Protected ReadOnly LibraryFolder As String

    Protected Sub New()
        UseOwnRegistry()
        LibraryFolder = Path.Combine(Path.GetTempPath(), "GalleDex.Tests", Guid.NewGuid().ToString("N"))
        CopyFolder(Path.Combine(BinFolder, "Library"), LibraryFolder)
        Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\JalsarioEng")
            regKey.SetValue("LibDir", LibraryFolder)
            regKey.SetValue("ApplDir", BinFolder)
        End Using
        App = Host.Start(Path.Combine(BinFolder, "cabinet.scene.xml"))
    End Sub

    ''' <summary>The sample door model of the library copy.</summary>
    Protected ReadOnly Property DoorModel As String
        Get
            Return Path.Combine(LibraryFolder, "Doors", "Models", "Classic", "Door.ics")
        End Get
    End Property

    ''' <summary>
    ''' Under Mono the current user's registry is one folder for every process of the user; the
    ''' tests keep theirs beside them.
    ''' </summary>
    Private Shared Sub UseOwnRegistry()
        If m_bOwnRegistry Then Return
        m_bOwnRegistry = True
        Dim tKeyHandler As Type = GetType(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")
        If tKeyHandler Is Nothing Then Return
        Dim fStore = tKeyHandler.GetField("user_store", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        If fStore IsNot Nothing Then fStore.SetValue(Nothing, Path.Combine(BinFolder, "registry"))
    End Sub

    Private Shared Sub CopyFolder(ByVal strFrom As String, ByVal strTo As String)
        Directory.CreateDirectory(strTo)
        For Each strFile As String In Directory.GetFiles(strFrom)
            File.Copy(strFile, Path.Combine(strTo, Path.GetFileName(strFile)))
        Next
        For Each strDir As String In Directory.GetDirectories(strFrom)
            CopyFolder(strDir, Path.Combine(strTo, Path.GetFileName(strDir)))
        Next
    End Sub

    ''' <summary>The open form of this type, Nothing when none is open.</summary>
    Protected Shared Function OpenForm(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ''' <summary>
    ''' Runs the action while a timer waits for a form of type T to be shown (a modal dialog the
    ''' action opens) and then acts on it as a user would.
    ''' </summary>
    Protected Shared Sub WhenShown(Of T As Form)(ByVal user As Action(Of T), ByVal action As Action)
        Dim bDone As Boolean = False
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If bDone Then Return
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If f Is Nothing OrElse Not f.Visible Then Return
                                   bDone = True
                                   user(f)
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Assert.True(bDone, GetType(T).Name & " was not shown.")
    End Sub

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

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f Is Host.Frame Then f.Close()
        Next
        Host.Stop()
        Try
            Directory.Delete(LibraryFolder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
