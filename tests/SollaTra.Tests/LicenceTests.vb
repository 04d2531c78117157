Imports System.IO
Imports IronCADHost

''' <summary>
''' The licence checks in front of the catalog entries: here no licence file or hardware key
''' passes, so each start refuses with its own message and opens nothing.
''' </summary>
Public Class LicenceTests
    Inherits HostTest

    <Theory>
    <InlineData("OnDragDropStartHWReplacement")>
    <InlineData("OnDragDropStartHWLibraryManager")>
    <InlineData("OnDragDrop_CopyHW")>
    Public Sub HardwareStart_WithoutLicence_Refuses(ByVal strMethod As String)
        Dim cMessages = CaptureMessages(Sub() Host.Drop("SollaTra.Hardware", strMethod, Host.Hook("Side left", face:=6)))

        Assert.Contains(cMessages, Function(m) m.StartsWith("License not found !"))
        Assert.Empty(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Namespace = "SollaTra"))
    End Sub

    <Fact>
    Public Sub HardwareStart_WithAnInvalidLicenceFile_Refuses()
        Dim strLicence As String = Path.Combine(TestLibrary.BinFolder, "JalsarioEng.lic")
        File.WriteAllText(strLicence, "not a licence")
        Try
            Dim cMessages = CaptureMessages(Sub() Host.Drop("SollaTra.Hardware", "OnDragDropStartHWReplacement", Host.Hook()))
            Assert.Equal("LicenseFile is not valid !", cMessages(0).Split(ControlChars.Cr, ControlChars.Lf)(0))
            Assert.Empty(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Namespace = "SollaTra"))
        Finally
            File.Delete(strLicence)
        End Try
    End Sub

    <Fact>
    Public Sub ParametricBehaviour_WithoutLicenceFile_DoesNothing()
        Dim cMessages = CaptureMessages(Sub() Host.Drop("SollaTra.HardwareParametric", "OnDragDropAddBehaviorToHW", Host.Hook("Side left")))
        Assert.Empty(cMessages)
        Assert.Equal(0, Elem("Side left").Shape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count)
    End Sub

    <Fact>
    Public Sub ParametricBehaviour_WithAnInvalidLicenceFile_Refuses()
        Dim strLicence As String = Path.Combine(TestLibrary.BinFolder, "JalsarioEng.lic")
        File.WriteAllText(strLicence, "not a licence")
        Try
            Dim cMessages = CaptureMessages(Sub() Host.Drop("SollaTra.HardwareParametric", "OnDragDropAddBehaviorToHW", Host.Hook("Side left")))
            Assert.StartsWith("LicenseFile is not valid !", Assert.Single(cMessages))
        Finally
            File.Delete(strLicence)
        End Try
    End Sub

End Class
