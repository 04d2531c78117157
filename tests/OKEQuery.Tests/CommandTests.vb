Imports System.Windows.Forms

''' <summary>
''' The licence-gated commands, run as the licence check lets them run (the work each check
''' guards), and setOikemaPanelBorderInfo, whose result is not checked.
''' </summary>
Public Class CommandTests
    Implements IDisposable

    ''' <summary>
    ''' A new SampleHost for each test. xUnit builds this class once per test and calls Dispose
    ''' after it, so each test starts from the sample scene loaded afresh.
    ''' </summary>
    Private ReadOnly host As New SampleHost()
    ''' <summary>
    ''' This field must stay after host. Field initialisers run in declaration order, and the
    ''' OKEQuery constructor throws "Impossible to get a reference to the IronCAD" when no host is
    ''' running (see QueryTests).
    ''' </summary>
    Private ReadOnly q As New OKEQuery.OKEQuery()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the host that SampleHost started, once this test's commands have run.
        host.Dispose()
    End Sub

    ''' <summary>Runs a command that opens a modal window; the window is closed with the result given, and its title returned.</summary>
    Private Shared Function RunAndClose(command As Action, result As DialogResult) As String
        ' The title stays Nothing when no modal window appears while the command runs, which is
        ' what the Block case of OpenPanelManagerEditsThePanelOfEitherKind checks.
        Dim title As String = Nothing
        ' A Windows Forms timer ticks on the UI thread inside the modal window's own message loop.
        ' That is how it reaches the window while command() is still blocked in ShowDialog.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each frm As Form In Application.OpenForms
                                       ' Only a modal form is taken, and only the first one found
                                       ' in OpenForms.
                                       If frm.Modal Then
                                           title = frm.Text
                                           ' The timer is stopped before the window is answered,
                                           ' so a later tick cannot answer a second window. The
                                           ' title is always that of the first modal window.
                                           timer.Stop()
                                           ' Setting DialogResult on a modal form ends its
                                           ' ShowDialog with that value, and command() continues
                                           ' from there.
                                           frm.DialogResult = result
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            command()
        Finally
            ' The timer is disposed in Finally even when command throws, so it never keeps ticking
            ' into a later test.
            timer.Dispose()
        End Try
        ' For example, OpenLibraryMaterialLicensed shows a window titled "Materials". The tick
        ' records that title, closes the window with Cancel, and the title is returned here.
        Return title
    End Function

    <Fact>
    Public Sub CreateIniContentIsTheCAMExportOfThePart()
        ' The ...Licensed methods run the work the licence check guards, so these tests need no
        ' licence file. The export names the element on a header line.
        Dim text As String = q.CreateIniContentLicensed(host.El("Side")).ToString()
        Assert.Contains("# Element Name  : Side", text)
    End Sub

    <Fact>
    Public Sub OpenLibraryOpensTheLibraryManager()
        q.OpenLibraryLicensed()
        ' The library manager is not modal, so it is still in OpenForms after the call returns. It
        ' is matched by type name and closed at the end of the test.
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "dlgLibraryMgr")
        Assert.NotNull(frm)
        Assert.True(frm.Visible)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ApplyDrillCutsTheHingeHoleAndRemoveDrillTakesItOut()
        ' Side starts with two CNC features. Drilling the cabinet adds one HOLE_HWDRILL child to
        ' Side and leaves Door with none.
        Assert.Equal(2, q.getCNCFeaturesFromPanel(host.El("Side")))
        q.ApplyDrillLicensed(host.El("Cabinet"))
        Assert.Equal(3, q.getCNCFeaturesFromPanel(host.El("Side")))
        Assert.Contains(host.El("Side").Children, Function(f) f.Name.StartsWith("HOLE_HWDRILL"))
        Assert.Equal(0, q.getCNCFeaturesFromPanel(host.El("Door")))

        ' The page's update count is taken before the removal, so the later check shows that
        ' RemoveDrill refreshed the page.
        Dim updates As Integer = IronCADHost.Host.Doc.Page.UpdateCount
        q.RemoveDrillLicensed(host.El("Cabinet"))
        Assert.Equal(2, q.getCNCFeaturesFromPanel(host.El("Side")))
        Assert.True(IronCADHost.Host.Doc.Page.UpdateCount > updates)
        ' the set that marks the removal lives only while it runs
        Assert.Null(IronCADHost.Host.App.AttributeMgr.GetAttributeSet("DRILL_IS_ACTIVE"))

        ' with no element the whole page is drilled
        q.ApplyDrillLicensed()
        ' Side is back to three features, so the call with no element reached the same panel as
        ' the call on Cabinet.
        Assert.Equal(3, q.getCNCFeaturesFromPanel(host.El("Side")))
    End Sub

    <Fact>
    Public Sub OpenLibraryMaterialShowsTheMaterialWindow()
        ' Cancel closes the material window without changes, and its title is the one expected.
        Assert.Equal("Materials", RunAndClose(Sub() q.OpenLibraryMaterialLicensed(), DialogResult.Cancel))
    End Sub

    <Fact>
    Public Sub OpenPanelManagerEditsThePanelOfEitherKind()
        ' Side (a Panel) and Back (a GenericPanel, see QueryTests) both open the window titled
        ' "Panel".
        Assert.Equal("Panel", RunAndClose(Sub() q.OpenPanelManagerLicensed(host.El("Side")), DialogResult.OK))
        Assert.Equal("Panel", RunAndClose(Sub() q.OpenPanelManagerLicensed(host.El("Back")), DialogResult.OK))
        ' neither kind of panel: nothing opens
        Assert.Null(RunAndClose(Sub() q.OpenPanelManagerLicensed(host.El("Block")), DialogResult.OK))
    End Sub

    <Fact>
    Public Sub CreateGenericPanelTurnsAPartIntoOne()
        ' Block is of type None in the sample scene. After the command it reads back as
        ' GenericPanel and owns an OKEPanelloGeneric set.
        q.CreateGenericPanelLicensed(host.El("Block"))
        Assert.Equal(OKEQuery.OKEQuery.OikemaElementType.GenericPanel, q.getOikemaElementType(host.El("Block")))
        Assert.NotNull(host.El("Block").AttributeMgr.GetAttributeSet("OKEPanelloGeneric"))
    End Sub

    <Fact>
    Public Sub SetPanelInfoWritesTheOverdimsThatPanelInfoReadsBack()
        ' The values written to Side are read back unchanged by getOikemaPanelInfo just below.
        Assert.True(q.setOikemaPanelInfoLicensed(host.El("Side"), 2, "Woods", "WAL-18", "Walnut", {1.0, 2.0, 3.5}, True))
        Dim grain As Integer, code As String = "", material As String = "", refParam As Integer
        ' Dim overDims(2) gives three elements, indices 0 to 2.
        Dim overDims(2) As Double
        Assert.True(q.getOikemaPanelInfo(host.El("Side"), grain, code, material, refParam, overDims))
        Assert.Equal(2, grain)
        Assert.Equal("WAL-18", code)
        Assert.Equal("Walnut", material)
        Assert.Equal({1.0, 2.0, 3.5}, overDims)

        ' Back is a generic panel, so the material lands in its OKEPanelloGeneric set. The
        ' overdims {0.5, 0, 0} read back as doubles.
        Assert.True(q.setOikemaPanelInfoLicensed(host.El("Back"), 0, "Boards", "MDF-4", "MDF", {0.5, 0, 0}, False))
        Assert.Equal("MDF", host.Attr("Back", "OKEPanelloGeneric", "Material"))
        Assert.True(q.getOikemaPanelInfo(host.El("Back"), grain, code, material, refParam, overDims))
        Assert.Equal({0.5, 0.0, 0.0}, overDims)
        ' Block is neither kind of panel, so the write returns False.
        Assert.False(q.setOikemaPanelInfoLicensed(host.El("Block"), 0, "Boards", "MDF-4", "MDF", {0, 0, 0}, False))
    End Sub

    <Fact>
    Public Sub HighlightBorderTakesAOneBasedIndex()
        ' Side's shape update count before the highlight. A higher count afterwards shows the
        ' highlight touched the shape.
        Dim before As Integer = host.El("Side").Shape.UpdateCount
        q.HighlightOikemaPanelBorderLicensed(host.El("Side"), 3)
        Assert.True(host.El("Side").Shape.UpdateCount > before)
        ' Index 0 on Back asserts nothing; the call only needs to return without throwing.
        q.HighlightOikemaPanelBorderLicensed(host.El("Back"), 0)
    End Sub

    <Fact>
    Public Sub SetBorderInfoWritesTheFourBorders()
        ' Each array holds the four borders in order. Border 2 has neither code nor material, and
        ' border 4 has a code but no material. The last argument, -1, leaves the reference side
        ' alone.
        Assert.True(q.setOikemaPanelBorderInfo(host.El("Door"), "Edges", {"ABS-2", "", "ABS-1", "ABS-1"}, {"ABS White", "", "ABS White", ""}, {2, 0, 1, 1}, -1))
        Dim cats() As String = Nothing, mats() As String = Nothing, codes() As String = Nothing, th() As Double = Nothing
        Assert.True(q.getOikemaPanelBorderInfo(host.El("Door"), cats, mats, codes, th))
        ' a border needs both code and material
        Assert.Equal({"ABS-2", Nothing, "ABS-1", Nothing}, codes)
        ' The thickness reads as 0 where the border is not active. Border 4 was given 1 but reads
        ' 0.0, because its material was empty.
        Assert.Equal({2.0, 0, 1.0, 0}, th)

        ' a side of 0 or more becomes the reference border, a negative one leaves it
        Assert.True(q.setOikemaPanelBorderInfo(host.El("Side"), "Edges", {"", "", "", ""}, {"", "", "", ""}, {0, 0, 0, 0}, -1))
        ' With -1 the reference border keeps Side's value from the sample scene, which is 1.
        Assert.Equal(1, q.getOikemaPanelBorderSide(host.El("Side")))
        ' All four borders were cleared, so Side has no active border and the read returns False.
        Assert.False(q.getOikemaPanelBorderInfo(host.El("Side"), cats, mats, codes, th))
        Assert.True(q.setOikemaPanelBorderInfo(host.El("Side"), "Edges", {"", "", "", ""}, {"", "", "", ""}, {0, 0, 0, 0}, 2))
        ' A side of 2 makes border 2 the reference.
        Assert.Equal(2, q.getOikemaPanelBorderSide(host.El("Side")))
    End Sub

    <Fact>
    Public Sub SetBorderInfoSwitchesABorderOfAGenericPanelOff()
        Assert.True(q.setOikemaPanelBorderInfo(host.El("Back"), "Edge paper", {"PAP-1", "", "", ""}, {"Paper", "", "", ""}, {0.4, 0, 0, 0}, -1))
        ' The second call fills only border 2, so border 1, active after the first call, is
        ' switched off by its now empty code and material.
        Assert.True(q.setOikemaPanelBorderInfo(host.El("Back"), "Edge paper", {"", "PAP-2", "", ""}, {"", "Paper", "", ""}, {0, 0.4, 0, 0}, -1))
        Dim cats() As String = Nothing, mats() As String = Nothing, codes() As String = Nothing, th() As Double = Nothing
        Assert.True(q.getOikemaPanelBorderInfo(host.El("Back"), cats, mats, codes, th))
        ' Only border 2 is left with a code.
        Assert.Equal({Nothing, "PAP-2", Nothing, Nothing}, codes)
    End Sub
End Class
