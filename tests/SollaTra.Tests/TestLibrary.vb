Imports System.IO
Imports Microsoft.Win32

' The tests share the host's static state and the library settings: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the library settings (registry values LibDir and ApplDir that JalsarioMain reads) at
''' the sample hardware library copied beside the tests.
''' </summary>
Public Module TestLibrary

    Public ReadOnly BinFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Private m_bOwnRegistry As Boolean

    ''' <summary>
    ''' Under Mono the current user's registry is one folder for every process of the user; the
    ''' tests keep theirs beside them, so that other test runs don't change their settings.
    ''' </summary>
    Private Sub UseOwnRegistry()
        If m_bOwnRegistry Then Return
        m_bOwnRegistry = True
        Dim tKeyHandler As Type = GetType(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")
        If tKeyHandler Is Nothing Then Return
        Dim fStore = tKeyHandler.GetField("user_store", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        If fStore IsNot Nothing Then fStore.SetValue(Nothing, Path.Combine(BinFolder, "registry"))
    End Sub

    Public Sub Use()
        UseOwnRegistry()
        Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\JalsarioEng")
            regKey.SetValue("LibDir", Path.Combine(BinFolder, "Library"))
            regKey.SetValue("ApplDir", BinFolder)
        End Using
    End Sub

End Module
