Imports DordaTra
Imports OKEQuery.OKEQuery

''' <summary>The queries that need no licence, on the sample scene.</summary>
Public Class QueryTests
    Implements IDisposable

    ''' <summary>
    ''' A new sample scene for each test, stopped in Dispose.
    ''' </summary>
    Private ReadOnly host As New SampleHost()
    ''' <summary>
    ''' This field must follow host, because the constructor needs the running host.
    ''' </summary>
    Private ReadOnly q As New OKEQuery.OKEQuery()

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    <Fact>
    Public Sub ConstructorWithoutRunningHostThrows()
        ' The host is stopped first (the field above was already built while it ran), so a new
        ' constructor finds no running host and throws.
        host.Dispose()
        Dim ex = Assert.Throws(Of ApplicationException)(Function() New OKEQuery.OKEQuery())
        Assert.Equal("Impossible to get a reference to the IronCAD", ex.Message)
    End Sub

    <Fact>
    Public Sub ElementTypeFollowsTheShapeMarkers()
        ' The type follows the markers on each shape: the cabinet group, two panels, the generic
        ' back, the hinge assembly, its cup, and Block with no marker.
        Assert.Equal(OikemaElementType.Cabinet, q.getOikemaElementType(host.El("Cabinet")))
        Assert.Equal(OikemaElementType.Panel, q.getOikemaElementType(host.El("Side")))
        Assert.Equal(OikemaElementType.Panel, q.getOikemaElementType(host.El("Door")))
        Assert.Equal(OikemaElementType.GenericPanel, q.getOikemaElementType(host.El("Back")))
        Assert.Equal(OikemaElementType.AssemblyHardware, q.getOikemaElementType(host.El("Hinge")))
        Assert.Equal(OikemaElementType.Hardware, q.getOikemaElementType(host.El("Hinge cup")))
        Assert.Equal(OikemaElementType.None, q.getOikemaElementType(host.El("Block")))
    End Sub

    <Fact>
    Public Sub PROPanelXTIsACabinetOnAGroupAndAPanelOnAPart()
        ' Variable 1 of triName holds the marker. "PROPanelXT" gives Cabinet on the group and
        ' Panel on the part.
        host.Vars("Cabinet").Variable(EyeVariableComponentVariables.triName, 1).Value = "PROPanelXT"
        host.Vars("Side").Variable(EyeVariableComponentVariables.triName, 1).Value = "PROPanelXT"
        Assert.Equal(OikemaElementType.Cabinet, q.getOikemaElementType(host.El("Cabinet")))
        Assert.Equal(OikemaElementType.Panel, q.getOikemaElementType(host.El("Side")))
        ' the hardware markers are exact names
        host.Vars("Hinge cup").Variable(EyeVariableComponentVariables.triName, 1).Value = "HWComponent2"
        ' "HWComponent2" is not one of the exact hardware names, so the cup drops to None.
        Assert.Equal(OikemaElementType.None, q.getOikemaElementType(host.El("Hinge cup")))
    End Sub

    <Fact>
    Public Sub HardwareTypeComesFromTheAssemblyNumber()
        ' The hinge starts as Cosmetic. Setting its triNumber variable 1 to 0 makes it Structural,
        ' while non-assembly elements give NotValid.
        Assert.Equal(OikemaHardwareType.Cosmetic, q.getOikemaHardwareType(host.El("Hinge")))
        host.Vars("Hinge").Variable(EyeVariableComponentVariables.triNumber, 1).Value = 0
        Assert.Equal(OikemaHardwareType.Structural, q.getOikemaHardwareType(host.El("Hinge")))
        Assert.Equal(OikemaHardwareType.NotValid, q.getOikemaHardwareType(host.El("Hinge cup")))
        Assert.Equal(OikemaHardwareType.NotValid, q.getOikemaHardwareType(host.El("Side")))
    End Sub

    <Fact>
    Public Sub OrientationFollowsThePanelRotation()
        ' Each panel's orientation comes from the rotation the sample scene gives it.
        Assert.Equal(OikemaPanelOrientation.Lateral, q.GetOikemaPanelOrientation(host.El("Side")))
        Assert.Equal(OikemaPanelOrientation.Front, q.GetOikemaPanelOrientation(host.El("Door")))
        Assert.Equal(OikemaPanelOrientation.Top, q.GetOikemaPanelOrientation(host.El("Top")))
        Assert.Equal(OikemaPanelOrientation.TopInclined, q.GetOikemaPanelOrientation(host.El("Slope")))
        ' The generic back gives NotValidElement rather than an orientation.
        Assert.Equal(OikemaPanelOrientation.NotValidElement, q.GetOikemaPanelOrientation(host.El("Back")))
    End Sub

    <Theory>
    <InlineData(0, 0, 1, 30, OikemaPanelOrientation.Lateral)>
    <InlineData(0, 0, -1, 60, OikemaPanelOrientation.Front)>
    <InlineData(0, 0, 1, 90, OikemaPanelOrientation.Exception)>
    <InlineData(1, 0, 0, 90, OikemaPanelOrientation.Exception)>
    Public Sub OrientationRulesOnAxisAndAngle(x As Double, y As Double, z As Double, angle As Double, expected As OikemaPanelOrientation)
        ' Side's transform is replaced by a rotation of the given angle about axis (x, y, z). For
        ' example, 30 about +z gives Lateral, 60 about -z gives Front, and 90 about z or x gives
        ' Exception.
        host.El("Side").SetPositionTransform(HostScene.Component.AxisAngleMatrix(x, y, z, angle))
        Assert.Equal(expected, q.GetOikemaPanelOrientation(host.El("Side")))
    End Sub

    <Fact>
    Public Sub PanelInfoReadsTheSetsOverdimsInLHSOrder()
        ' refParam starts at 0 here and is set to 7 before Back is read.
        Dim grain As Integer, code As String = "", material As String = "", refParam As Integer = 0
        Dim overDims(2) As Double
        Assert.True(q.getOikemaPanelInfo(host.El("Side"), grain, code, material, refParam, overDims))
        Assert.Equal(1, grain)
        Assert.Equal("OAK-18", code)
        Assert.Equal("Oak", material)
        Assert.Equal(1, refParam)
        ' Side's set gives the overdims {1.5, 2.5, 0}, in the order the test name calls LHS.
        Assert.Equal({1.5, 2.5, 0.0}, overDims)

        refParam = 7
        ' refParam comes back as 7, so reading a generic panel leaves it untouched.
        Assert.True(q.getOikemaPanelInfo(host.El("Back"), grain, code, material, refParam, overDims))
        Assert.Equal(2, grain)
        Assert.Equal("HDF-4", code)
        Assert.Equal(7, refParam)
        ' Block is no panel, so there is no info to read.
        Assert.False(q.getOikemaPanelInfo(host.El("Block"), grain, code, material, refParam, overDims))
        ' a panel without its set has no info
        host.El("Top").AttributeMgr.RemoveAttributeSet("OKEPanello")
        ' Top without its OKEPanello set returns False, although it is still a panel.
        Assert.False(q.getOikemaPanelInfo(host.El("Top"), grain, code, material, refParam, overDims))
    End Sub

    <Fact>
    Public Sub BorderSideIsReadAndWrittenInVariableAndAttribute()
        Assert.Equal(1, q.getOikemaPanelBorderSide(host.El("Side")))
        ' For Side the value is written to triNumber variable 121 of its first variable component,
        ' checked on the next line.
        Assert.True(q.SetOikemaPanelBorderSide(host.El("Side"), 3))
        Assert.Equal(3, host.Vars("Side").Variable(EyeVariableComponentVariables.triNumber, 121).Value)
        Assert.Equal(3, q.getOikemaPanelBorderSide(host.El("Side")))
        ' a generic panel keeps it in its own set
        Assert.True(q.SetOikemaPanelBorderSide(host.El("Back"), 2))
        ' Back stores the side in the IDBorderRef attribute of its OKEPanelloGeneric set.
        Assert.Equal(2, host.Attr("Back", "OKEPanelloGeneric", "IDBorderRef"))
        Assert.Equal(2, q.getOikemaPanelBorderSide(host.El("Back")))
        ' neither kind of panel
        Assert.False(q.SetOikemaPanelBorderSide(host.El("Block"), 2))
        ' Block gives 0 on read and False on write.
        Assert.Equal(0, q.getOikemaPanelBorderSide(host.El("Block")))
    End Sub

    <Fact>
    Public Sub BorderInfoListsTheActiveBorders()
        Dim cats() As String = Nothing, mats() As String = Nothing, codes() As String = Nothing, th() As Double = Nothing
        ' Each array has one entry per border, and an inactive border reads Nothing (code) and 0
        ' (thickness).
        Assert.True(q.getOikemaPanelBorderInfo(host.El("Side"), cats, mats, codes, th))
        Assert.Equal("ABS-2", codes(0))
        Assert.Null(codes(1))
        Assert.Equal("ABS-1", codes(2))
        Assert.Equal(2.0, th(0))
        Assert.Equal(1.0, th(2))
        Assert.Equal("Edges", cats(0))
        Assert.Equal("ABS Oak", mats(2))
        ' the door has no border
        Assert.False(q.getOikemaPanelBorderInfo(host.El("Door"), cats, mats, codes, th))
    End Sub

    <Fact>
    Public Sub CoverInfoReadsTheActiveCovers()
        Dim codes() As String = Nothing, th() As Double = Nothing
        ' Side has two covers; the second is inactive, so it reads Nothing with thickness 0.0.
        Assert.True(q.getOikemaPanelCoverInfo(host.El("Side"), codes, th))
        Assert.Equal({"HPL-WHITE", Nothing}, codes)
        Assert.Equal({0.8, 0.0}, th)
        Assert.False(q.getOikemaPanelCoverInfo(host.El("Block"), codes, th))
    End Sub

    <Fact>
    Public Sub FileNameJoinsNameAndId()
        ' The file name joins the element name and its Id with "_"; the 0 and "" arguments are not
        ' varied here.
        Assert.Equal("Side_" & host.El("Side").Id, q.getOikemaElementFileName(host.El("Side"), 0, ""))
    End Sub

    <Fact>
    Public Sub CNCFeaturesCountTheSubtractions()
        ' Side has two subtractions; the hinge has none.
        Assert.Equal(2, q.getCNCFeaturesFromPanel(host.El("Side")))
        Assert.Equal(0, q.getCNCFeaturesFromPanel(host.El("Hinge")))
    End Sub

    <Fact>
    Public Sub HardwareCodeIsTheBOMPartNumber()
        ' Each hardware element returns the part number from its BOM.
        Assert.Equal("HNG-110", q.getOikemaHWExternalCode(host.El("Hinge")))
        Assert.Equal("HNG-CUP", q.getOikemaHWExternalCode(host.El("Hinge cup")))
    End Sub
End Class
