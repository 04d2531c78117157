Imports System.IO
Imports SollaTra

''' <summary>The configuration files of the hardware library (DataUtils), written and read back.</summary>
Public Class DataUtilsTests

    ''' <summary>
    ''' DataUtils reads and writes its files under this folder in the test output.
    ''' </summary>
    Private Shared ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Library", "Hardware", "Data")

    Public Sub New()
        ' Runs before each test, because xUnit builds a new instance for every test.
        TestLibrary.Use()
    End Sub

    ''' <summary>
    ''' Builds a configuration with fixed values, varying only the length, so the read-back can be
    ''' compared field by field.
    ''' </summary>
    Private Shared Function Hinge(ByVal dLength As Double) As HWConfiguration
        Dim c As New HWConfiguration
        c.Length = dLength
        c.Thickness = 18
        c.Mode = 3
        c.StepDist = 32
        c.StartDistance = 100
        c.EndDistance = 90
        c.Elements = 3
        c.Optimized = True
        ' A rotation of 90 about z, which reads back as AngleRotation 90.
        c.SetRotation(0, 0, 1, 90)
        c.HWName = "Hinge"
        c.HWFileName = "Hinge.ics"
        c.HWDir = "Hinges"
        c.PositionalParam = "S/2"
        c.ZPosition = 1.5
        Return c
    End Function

    <Fact>
    Public Sub Configuration_IsReadBackAsWritten()
        Dim cList As New ArrayList From {Hinge(500), Hinge(1200)}
        ' The Configurations folder is created before saving. The save leaves .xmls and .xsds
        ' files there, both deleted in Finally.
        Directory.CreateDirectory(Path.Combine(DataFolder, "Configurations"))
        Assert.True(DataUtils.SaveHWConfigurationSetting("UnitTestConfig", cList, True))
        Try
            Dim cRead As ArrayList = DataUtils.getHWConfigurationSetting(Path.Combine(DataFolder, "Configurations", "UnitTestConfig.xmls"))
            Assert.Equal(2, cRead.Count)
            ' The second item is the 1200 one, so the read keeps the order of the list.
            Dim c As HWConfiguration = cRead(1)
            ' An entry read from a configuration file is placed in the grid.
            Assert.False(c.NotInGrid)
            Assert.Equal(1200.0, c.Length)
            Assert.Equal(18.0, c.Thickness)
            Assert.Equal(3, c.Mode)
            Assert.Equal(32.0, c.StepDist)
            Assert.Equal(100.0, c.StartDistance)
            Assert.Equal(90.0, c.EndDistance)
            Assert.Equal(3, c.Elements)
            Assert.True(c.Optimized)
            Assert.Equal(90.0, c.AngleRotation)
            Assert.Equal("Hinge.ics", c.HWFileName)
            Assert.Equal("Hinges", c.HWDir)
            Assert.Equal("S/2", c.PositionalParam)
            Assert.Equal(1.5, c.ZPosition)
        Finally
            File.Delete(Path.Combine(DataFolder, "Configurations", "UnitTestConfig.xmls"))
            File.Delete(Path.Combine(DataFolder, "Configurations", "UnitTestConfig.xsds"))
        End Try
    End Sub

    <Fact>
    Public Sub UserList_IsReadBackAsWrittenAndPlacesOutsideTheGrid()
        Assert.True(DataUtils.SaveUserList("UnitTestList", New ArrayList From {Hinge(500)}))
        Dim strFile As String = Path.Combine(DataFolder, "UserList", "UnitTestList.xml")
        Try
            Assert.True(DataUtils.DoesUserListExist("UnitTestList"))
            ' The saved user list reads back as its single configuration.
            Dim c As HWConfiguration = Assert.Single(DataUtils.GetUserList(strFile).Cast(Of HWConfiguration))
            Assert.Equal(32.0, c.StepDist)
            Assert.Equal("Hinge", c.HWName)
            Assert.Equal("S/2", c.PositionalParam)

            ' A panel placement that names a user list places it outside the grid.
            c = Assert.Single(DataUtils.getHWConfigurationSetting(strFile).Cast(Of HWConfiguration))
            Assert.True(c.NotInGrid)
            Assert.Equal(3, c.Elements)
        Finally
            File.Delete(strFile)
            ' The .xsd written beside the .xml is removed as well.
            File.Delete(Path.ChangeExtension(strFile, "xsd"))
        End Try
        ' Once the file is deleted, the list no longer exists.
        Assert.False(DataUtils.DoesUserListExist("UnitTestList"))
    End Sub

    <Fact>
    Public Sub PanelPlacement_IsReadBackAsWritten()
        ' The arguments map to IDFace 6, IDVertex 1, the configuration path and IDDirection 2, as
        ' the asserts below read them.
        Dim cList As New ArrayList From {New HWConfigSetting(6, 1, "Configurations\Hinge.xmls", 2)}
        Assert.True(DataUtils.SavePanelConfigurationSetting("UnitTestPanel", cList))
        Try
            Dim cRead As ArrayList = DataUtils.GetPanelConfigurationSetting("UnitTestPanel")
            Dim c As HWConfigSetting = Assert.Single(cRead.Cast(Of HWConfigSetting))
            Assert.Equal(6, c.IDFace)
            Assert.Equal(1, c.IDVertex)
            Assert.Equal(2, c.IDDirection)
            Assert.Equal("Configurations\Hinge.xmls", c.HWConfiguration)
        Finally
            File.Delete(Path.Combine(DataFolder, "Placement", "UnitTestPanel.xml"))
            File.Delete(Path.Combine(DataFolder, "Placement", "UnitTestPanel.xsd"))
        End Try
    End Sub

    <Fact>
    Public Sub MissingFiles_GiveEmptyLists()
        ' A missing .xmls file gives an empty list, while a name with another extension gives
        ' Nothing.
        Assert.Empty(DataUtils.GetPanelConfigurationSetting("NoSuchPanel"))
        Assert.Empty(DataUtils.getHWConfigurationSetting(Path.Combine(DataFolder, "Configurations", "NoSuch.xmls")))
        Assert.Null(DataUtils.getHWConfigurationSetting(Path.Combine(DataFolder, "Configurations", "NoSuch.txt")))
    End Sub

    <Fact>
    Public Sub Steps_SkipLinesThatAreNoNumber()
        Dim strFile As String = Path.Combine(DataFolder, "Steps.dat")
        ' The library's own file is kept so it can be written back in Finally.
        Dim strOld As String = File.ReadAllText(strFile)
        ' The file is written as a header line, 32, a blank line and 64. Only 32 and 64 become
        ' items, so the header and the blank line are skipped.
        File.WriteAllText(strFile, "Steps" & vbCrLf & "32" & vbCrLf & "   " & vbCrLf & "64" & vbCrLf)
        Try
            Dim cCombo As New ComboBox
            DataUtils.populateComboSteps(cCombo)
            Assert.Equal({"32", "64"}, cCombo.Items.Cast(Of String)())
        Finally
            ' The original contents are restored even when an assert fails.
            File.WriteAllText(strFile, strOld)
        End Try
    End Sub

End Class
