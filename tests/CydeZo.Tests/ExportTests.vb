Imports IronCADHost
Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinTree

Public Class ExportTests
    Inherits KitchenTest

    ''' <summary>Clicks Create BOM on the root, answering the settings dialog with "elaborate all".</summary>
    Private Function CreateTextBOM(ByVal dlg As Global.CydeZo.dlgBOM) As String
        SelectNode(dlg, dlg.TreeList.Nodes(0))
        Using driver As New DialogDriver()
            driver.Answer(Of Global.CydeZo.dlgBOMSetting)(Sub(f)
                                                              f.ToggleElaborateAll.Checked = True
                                                              f.btnOk.PerformClick()
                                                          End Sub)
            dlg.tsBtnCreateBOM.PerformClick()
        End Using
        Return File.ReadAllText(Path.Combine(Folder, "Kitchen.BOM"))
    End Function

    <Fact>
    Public Sub TextBOM_WritesPartsAndPricedHardware()
        Dim strBOM = CreateTextBOM(OpenBOM())

        Assert.Contains("ExportVersion = 20.0", strBOM)
        ' 11 parts: every checked part and panel of the tree; hardware apart.
        Assert.Equal(11, CountOf(strBOM, "[StartPart]"))
        Assert.Equal(CountOf(strBOM, "[StartPart]"), CountOf(strBOM, "[EndPart]"))
        Assert.Contains("Name = Door" & vbCrLf & "PartNumber = DOOR-596", strBOM.Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
        ' Hardware: the items of an expanded assembly, with its part number, the price from the
        ' library's price list and the user-set count (1 without one).
        Dim strHinge = Block(strBOM, "PartNumber = HW-HINGE-110")
        Assert.Contains("Name = Hinge cup [2]", strHinge)
        Assert.Contains("Quantity = 2", strHinge)
        Assert.Contains("UnitPrice = 4.2", strHinge)
        Assert.Contains("Parent = Base 600", strHinge)
        Assert.Contains("Quantity = 1", Block(strBOM, "PartNumber = HW-HANDLE-128"))
    End Sub

    <Fact>
    Public Sub TextBOM_LeavesOutWhatIsNotInTheBOM()
        Dim dlg = OpenBOM()
        ' Unchecking a part in the tree excludes it ("-" before its name); the handle is taken
        ' out of the BOM through its own flag.
        Dim cPlinth = FindNode(dlg.TreeList.Nodes, "Plinth")
        cPlinth.CheckedState = CheckState.Unchecked
        Assert.Equal("-Plinth", Elem("-Plinth").Name)
        Elem("Handle").IncludedInBOM = False

        Dim strBOM = CreateTextBOM(dlg)
        Assert.DoesNotContain("Plinth", strBOM)
        Assert.DoesNotContain("HW-HANDLE-128", strBOM)
        Assert.Contains("HW-HINGE-110", strBOM)
    End Sub

    <Fact>
    Public Sub DrawersBOM_WritesOnlyTheDrawers()
        ' Unmarked parts are written too (the BOM settings' "elaborate all").
        JalsarioMain.Utils.SetElaborateUnmarkedElementsSetting(1)
        Dim dlg = OpenBOM()
        SelectNode(dlg, dlg.TreeList.Nodes(0))
        dlg.tsBtnCreateBOMDrawers.PerformClick()
        Dim strBOM = File.ReadAllText(Path.Combine(Folder, "Kitchen_Drawers.bomd"))
        Assert.Contains("Name = Drawer front", strBOM)
        Assert.Contains("PartNumber = HW-SLIDE-450", strBOM)
        Assert.DoesNotContain("Name = Door", strBOM)
        Assert.False(File.Exists(Path.Combine(Folder, "Kitchen.BOM")))
    End Sub

    <Theory>
    <InlineData("QPlan")>
    <InlineData("QNest")>
    Public Sub Planner_GetsTheBOMAndTheDialogCloses(ByVal strTool As String)
        Dim strExe = Path.Combine(BinFolder, strTool & ".exe")
        Dim strRecord = Path.Combine(BinFolder, strTool & ".handed.txt")
        File.Delete(strRecord)
        SaveSetting("JalsarioEng-BOM", "Tools", strTool, strExe)

        Dim dlg = OpenBOM()
        SelectNode(dlg, dlg.TreeList.Nodes(0))
        If strTool = "QPlan" Then dlg.tsbtnStartQPlan.PerformClick() Else dlg.tsbtnStartQNest.PerformClick()

        Assert.True(dlg.IsDisposed Or Not dlg.Visible)
        Dim sw = Stopwatch.StartNew()
        While Not File.Exists(strRecord) And sw.ElapsedMilliseconds < 20000
            Threading.Thread.Sleep(100)
        End While
        Dim strHanded = File.ReadAllText(strRecord)
        ' The planner was handed the BOM file, and it existed with its lines.
        Assert.Matches("Kitchen\.BOM \(\d+ lines\)", strHanded)
    End Sub

    <Fact>
    Public Sub ExcelReports_AreWrittenFromTheTree()
        Dim dlg = OpenBOM()
        ' The host's document has no folder, so each report is saved beside the scene by hand.
        Using driver As New DialogDriver()
            driver.AcceptSave(Path.Combine(Folder, "Kitchen_HW.xlsx"))
            dlg.ExportHardwareBOMToolStripMenuItem.PerformClick()
            driver.AcceptSave(Path.Combine(Folder, "Kitchen.xlsx"))
            dlg.ExportCabinetBOMToolStripMenuItem.PerformClick()
            driver.AcceptSave(Path.Combine(Folder, "CAB-Kitchen.xlsx"))
            dlg.ExportCabinetListToolStripMenuItem.PerformClick()
            driver.AcceptSave(Path.Combine(Folder, "Kitchen_Covers.xlsx"))
            dlg.ExportCoverListToolStripMenuItem.PerformClick()
        End Using

        Dim cHW = Workbook.Load(Path.Combine(Folder, "Kitchen_HW.xlsx")).Worksheets(0)
        Dim cCodes = Enumerable.Range(0, 40).Select(Function(r) CStr(cHW.Rows(r).Cells(1).Value)).ToList()
        Assert.Contains("HW-HINGE-110", cCodes)
        Assert.Contains("HW-SLIDE-450", cCodes)
        ' The cabinet BOM prices panels from the material price list (Oak 32.5, White 18).
        Dim cCab = Workbook.Load(Path.Combine(Folder, "Kitchen.xlsx")).Worksheets(0)
        Dim cPrices = Enumerable.Range(0, 40).Select(Function(r) cCab.Rows(r).Cells(19).Value).Where(Function(v) IsNumeric(v)).Select(Function(v) CDbl(v)).ToList()
        Assert.Contains(32.5, cPrices)
        Assert.Contains(18.0, cPrices)
        Assert.True(File.Exists(Path.Combine(Folder, "CAB-Kitchen.xlsx")))
        Assert.True(File.Exists(Path.Combine(Folder, "Kitchen_Covers.xlsx")))
    End Sub

    <Fact>
    Public Sub CabinetBOM_ShowsTheProjectAndTheMarkedCodes()
        Elem("Base 600").CustomProperties.Props.Add(New KeyValuePair(Of String, Object)("GARDENIA_CAB_ID", "C01"))
        Host.Find("101").CustomProperties.Props.Add(New KeyValuePair(Of String, Object)("GARDENIA_IDCODE", "SL-01"))
        Dim cCab = Workbook.Load(ExportCabinetBOM()).Worksheets(0)
        Assert.Equal("Kitchen", CStr(cCab.Rows(0).Cells(5).Value))
        Dim cCodes = Enumerable.Range(0, 40).Select(Function(r) CStr(cCab.Rows(r).Cells(2).Value)).ToList()
        Assert.Contains("C01", cCodes)
        Assert.Contains("SL-01", cCodes)
    End Sub

    <Fact>
    Public Sub CabinetBOM_WritesNoTotalForAGroupWithoutPanels()
        ' The foot outside the cabinets makes a group of its own with no panel rows: its total
        ' formula "=() * R…" does not parse and is left out.
        Using cPackage As New OfficeOpenXml.ExcelPackage(New FileInfo(ExportCabinetBOM()))
            Dim cFormulas = cPackage.Workbook.Worksheets(1).Cells.Select(Function(c) c.Formula).ToList()
            Assert.Contains("SUM(", String.Join(" ", cFormulas))
            Assert.DoesNotContain(cFormulas, Function(f) f.Contains("()"))
        End Using
    End Sub

    <Fact>
    Public Sub CabinetBOM_GrandTotalCountsComponentsAndLoosePanelsWithTheirQuantities()
        ' A PROActive component first (price 250 from OKE_PRICE, 2 of it), then panels outside
        ' any cabinet: a generic one, 1000 x 500 in Oak (32.5), and a curved one, 800 x 400 in
        ' White (18), 2 of each.
        Dim strScene = Path.Combine(Folder, "Loose.scene.xml")
        File.WriteAllText(strScene,
            "<scene name=""Loose"">" &
            "<assembly id=""400"" name=""Oven unit"" bomPartNumber=""PA-OVEN"" userQuantity=""2"">" &
            "<customProperty name=""OKE_PRICE"" value=""250"" />" &
            "<shape><component kind=""triVariable""><variable kind=""2"" index=""1"" value=""PROActiveUnit"" /></component></shape>" &
            "</assembly>" &
            "<part id=""410"" name=""Shelf"" size=""1000 500 20"" userQuantity=""2"">" &
            "<attributeSet name=""OKEPanelloGeneric""><attribute name=""Material"" value=""Chipboard"" /><attribute name=""MaterialType"" value=""Oak"" /></attributeSet>" &
            "<shape><component kind=""triVariable""><variable kind=""2"" index=""1"" value=""PanelGeneric"" /></component></shape>" &
            "</part>" &
            "<part id=""420"" name=""Bend"" size=""800 400 20"" userQuantity=""2"">" &
            "<attributeSet name=""OKEPanelloCurved""><attribute name=""Material"" value=""Chipboard"" /><attribute name=""MaterialType"" value=""White"" /></attributeSet>" &
            "<shape><component kind=""triVariable""><variable kind=""2"" index=""1"" value=""PanelCurved"" /></component></shape>" &
            "</part>" &
            "</scene>")
        Host.Start(strScene)

        Using cPackage As New OfficeOpenXml.ExcelPackage(New FileInfo(ExportCabinetBOM()))
            OfficeOpenXml.CalculationExtension.Calculate(cPackage.Workbook)
            Dim cTotal = cPackage.Workbook.Worksheets(1).Cells.Single(Function(c) c.Formula.StartsWith("SUM("))
            ' 250 x 2 + (0.5 m2 x 32.5) x 2 + (0.32 m2 x 18) x 2
            Assert.IsType(Of Double)(cTotal.Value)
            Assert.Equal(544.02, CDbl(cTotal.Value), 6)
        End Using
    End Sub

    <Fact>
    Public Sub ExcelReports_TakeTheSeedsExtensionInTheChosenFolder()
        ' The seeds are .xlsx workbooks: a report asked for as .xls is saved as .xlsx in the
        ' chosen folder, also when the folder's name holds the same extension text.
        Dim strDir = Path.Combine(Folder, "Reports.xls")
        Directory.CreateDirectory(strDir)
        Dim dlg = OpenBOM()
        Using driver As New DialogDriver()
            ExportExcelReports(dlg, driver, strDir, ".xls")
        End Using

        Assert.Equal({"CAB-Kitchen.xlsx", "Kitchen.xlsx", "Kitchen_Covers.xlsx", "Kitchen_HW.xlsx"},
                     Directory.GetFiles(strDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub ExcelReports_TellTheUserWhenTheLibraryHasNoCabinetFolder()
        Dim strLib = Path.Combine(Folder, "EmptyLibrary")
        Directory.CreateDirectory(strLib)
        Using cKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Prirevo\JalsarioEng")
            cKey.SetValue("LibDir", strLib)
        End Using
        Dim dlg = OpenBOM()
        Using driver As New DialogDriver()
            ExportExcelReports(dlg, driver, Folder, ".xlsx")
            ' Each report fails looking for its seed, and each says so.
            Assert.Equal(4, driver.Messages.Count)
        End Using
    End Sub

    ''' <summary>Saves the dialog's four Excel reports in strDir, each asked for with the extension strExt.</summary>
    Private Shared Sub ExportExcelReports(ByVal dlg As Global.CydeZo.dlgBOM, ByVal driver As DialogDriver, ByVal strDir As String, ByVal strExt As String)
        driver.AcceptSave(Path.Combine(strDir, "Kitchen_HW" & strExt))
        dlg.ExportHardwareBOMToolStripMenuItem.PerformClick()
        driver.AcceptSave(Path.Combine(strDir, "Kitchen" & strExt))
        dlg.ExportCabinetBOMToolStripMenuItem.PerformClick()
        driver.AcceptSave(Path.Combine(strDir, "CAB-Kitchen" & strExt))
        dlg.ExportCabinetListToolStripMenuItem.PerformClick()
        driver.AcceptSave(Path.Combine(strDir, "Kitchen_Covers" & strExt))
        dlg.ExportCoverListToolStripMenuItem.PerformClick()
    End Sub

    Private Function ExportCabinetBOM() As String
        Dim dlg = OpenBOM()
        Dim strFile = Path.Combine(Folder, "Kitchen.xlsx")
        Using driver As New DialogDriver()
            driver.AcceptSave(strFile)
            dlg.ExportCabinetBOMToolStripMenuItem.PerformClick()
        End Using
        Return strFile
    End Function

    Private Shared Function CountOf(ByVal s As String, ByVal strWhat As String) As Integer
        Return (s.Length - s.Replace(strWhat, "").Length) \ strWhat.Length
    End Function

    ''' <summary>The [Start…]…[End…] block of the BOM that holds strLine.</summary>
    Private Shared Function Block(ByVal s As String, ByVal strLine As String) As String
        Dim i = s.IndexOf(strLine)
        Assert.True(i >= 0, strLine)
        Dim iStart = s.LastIndexOf("[Start", i)
        Dim iEnd = s.IndexOf("[End", i)
        Dim iClose = s.IndexOf("]", s.IndexOf("[EndHardware", i))
        Return s.Substring(iStart, iClose - iStart)
    End Function

End Class
