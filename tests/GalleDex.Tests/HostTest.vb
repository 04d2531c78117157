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

    Private Shared Sub CopyFolder(ByVal strFrom As String, ByVal strTo As String)
        Directory.CreateDirectory(strTo)
        For Each strFile As String In Directory.GetFiles(strFrom)
            File.Copy(strFile, Path.Combine(strTo, Path.GetFileName(strFile)))
        Next
        For Each strDir As String In Directory.GetDirectories(strFrom)
            CopyFolder(strDir, Path.Combine(strTo, Path.GetFileName(strDir)))
        Next
    End Sub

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

    Public Sub Dispose() Implements IDisposable.Dispose
        StopHost()
        Try
            Directory.Delete(LibraryFolder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
