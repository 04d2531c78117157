''' <summary>
''' Without a licence (the host reports no add-in licence flags, the verifier refuses every file)
''' the gated commands refuse and leave the scene as it was; the licence queries report it.
''' </summary>
Public Class LicenceTests
    Implements IDisposable

    Private ReadOnly host As New SampleHost()
    Private ReadOnly q As New OKEQuery.OKEQuery()

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    <Fact>
    Public Sub GatedCommandsRefuseWithoutLicence()
        Assert.Equal("License not found !", q.CreateIniContent(host.El("Side")).ToString())
        Dim commands As Action() = {
            Sub() q.ApplyDrill(host.El("Side")),
            Sub() q.RemoveDrill(host.El("Side")),
            Sub() q.OpenLibrary(),
            Sub() q.OpenLibraryMaterial(),
            Sub() q.OpenPanelManager(host.El("Side")),
            Sub() q.CreateGenericPanel(host.El("Block"))}
        For Each gated In commands
            Assert.Equal("License not found !", Assert.Throws(Of ApplicationException)(gated).Message)
        Next
        q.HighlightOikemaPanelBorder(host.El("Side"), 1)
        Assert.False(q.setOikemaPanelInfo(host.El("Side"), 2, "Woods", "WAL-18", "Walnut", {1, 2, 3}, True))
        Assert.Equal("Oak", host.Attr("Side", "OKEPanello", "Material"))
        Assert.Equal(OKEQuery.OKEQuery.OikemaElementType.None, q.getOikemaElementType(host.El("Block")))
        Assert.False(q.IsOikemaLicensed())
    End Sub

    <Fact>
    Public Sub LicenceQueriesReportNoLicence()
        Assert.Equal(-2, q.GetOKELicenseType())
        Dim label As String = ""
        Dim endSupport As Date
        q.GetLicenseInfo(label, endSupport)
        Assert.Equal("Paraflex License Not Valid", label)
        Assert.False(q.IsOikemaLicensed())
    End Sub
End Class
