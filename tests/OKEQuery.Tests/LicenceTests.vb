Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Without a licence (the host reports no add-in licence flags, the verifier refuses every file)
''' the gated commands refuse and leave the scene as it was; the licence queries report it.
''' </summary>
Public Class LicenceTests
    Implements IDisposable

    ''' <summary>
    ''' A current-user registry key whose ApplDir value points the licence lookup at a folder. The
    ''' test deletes the key in Finally.
    ''' </summary>
    Private Const AppKey As String = "Software\Prirevo\OikemaEng"
    Private ReadOnly host As New SampleHost()
    Private ReadOnly q As New OKEQuery.OKEQuery()

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    <Fact>
    Public Sub GatedCommandsRefuseWithoutLicence()
        ' CreateIniContent returns the refusal text instead of throwing, unlike the commands
        ' listed below.
        Assert.Equal("License not found !", q.CreateIniContent(host.El("Side")).ToString())
        Dim commands As Action() = {
            Sub() q.ApplyDrill(host.El("Cabinet")),
            Sub() q.RemoveDrill(host.El("Side")),
            Sub() q.OpenLibrary(),
            Sub() q.OpenLibraryMaterial(),
            Sub() q.OpenPanelManager(host.El("Side")),
            Sub() q.CreateGenericPanel(host.El("Block"))}
        For Each gated In commands
            ' Each command refuses with an ApplicationException that carries the same message.
            Assert.Equal("License not found !", Assert.Throws(Of ApplicationException)(gated).Message)
        Next
        ' Without a licence the highlight returns without throwing, and setOikemaPanelInfo returns
        ' False.
        q.HighlightOikemaPanelBorder(host.El("Side"), 1)
        Assert.False(q.setOikemaPanelInfo(host.El("Side"), 2, "Woods", "WAL-18", "Walnut", {1, 2, 3}, True))
        ' The scene is left as it was: Side keeps its Oak material and two CNC features, and Block
        ' stays None.
        Assert.Equal("Oak", host.Attr("Side", "OKEPanello", "Material"))
        Assert.Equal(2, q.getCNCFeaturesFromPanel(host.El("Side")))
        Assert.Equal(OKEQuery.OKEQuery.OikemaElementType.None, q.getOikemaElementType(host.El("Block")))
        Assert.False(q.IsOikemaLicensed())
    End Sub

    <Fact>
    Public Sub LicenceQueriesReportNoLicence()
        ' The result is -2 when no licence file is found.
        Assert.Equal(-2, q.GetOKELicenseType())
        Dim label As String = ""
        Dim endSupport As Date = Date.Today
        q.GetLicenseInfo(label, endSupport)
        Assert.Equal("Paraflex License Not Valid", label)
        ' endSupport is overwritten with Date.MinValue, replacing today's date.
        Assert.Equal(Date.MinValue, endSupport)
        Assert.False(q.IsOikemaLicensed())
    End Sub

    <Fact>
    Public Sub TheApplicationFolderLicenceFileComesFirst()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "OKEQuery.Tests.App")
        Directory.CreateDirectory(folder)
        ' The verifier refuses this file. Its presence in the application folder gives -1 and the
        ' "Oikema" label, rather than the -2 and "Paraflex" label of the default lookup.
        File.WriteAllText(Path.Combine(folder, "OikemaEng.lic"), "not a licence")
        Try
            Using cKey As RegistryKey = Registry.CurrentUser.CreateSubKey(AppKey)
                cKey.SetValue("ApplDir", folder)
            End Using
            Assert.Equal(-1, q.GetOKELicenseType())
            Dim label As String = ""
            ' Nothing is passed for the date, because only the label is checked here.
            q.GetLicenseInfo(label, Nothing)
            Assert.Equal("Oikema License Not Valid", label)
        Finally
            File.Delete(Path.Combine(folder, "OikemaEng.lic"))
            ' Passing False means the cleanup does not throw when the key is already gone.
            Registry.CurrentUser.DeleteSubKeyTree(AppKey, False)
        End Try
    End Sub
End Class
