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

    Public Sub Use()
        UseOwnRegistry()
        Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\JalsarioEng")
            regKey.SetValue("LibDir", Path.Combine(BinFolder, "Library"))
            regKey.SetValue("ApplDir", BinFolder)
        End Using
    End Sub

End Module
