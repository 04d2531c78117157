Imports IronCADHost
Imports interop.ValvaVik
Imports Microsoft.Win32
Imports ElriNia

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The export to CAM on the sample scene (014_ElriNia/sample/kitchen.scene.xml), started in the
''' host stand-in: the drag-drop start (refused by its licence check), the export just behind that
''' check with its dialog answered as a user would, and 016's ExportPart(IZElement, shape).
''' </summary>
Public Class ExportTests
    Implements IDisposable

    Private Const SETTINGS As String = "Software\Prirevo\JalsarioEng"
    Private ReadOnly m_strBin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly m_strOut As String = Path.Combine(Path.GetTempPath(), "ElriNia.Tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_strIni As String
    Private ReadOnly m_strRecord As String

    Shared Sub New()
        UseOwnRegistry()
    End Sub

    Public Sub New()
        Directory.CreateDirectory(m_strOut)
        m_strIni = Path.Combine(m_strOut, "ini")
        m_strRecord = Path.Combine(m_strBin, "QCAM.received.txt")
        If File.Exists(m_strRecord) Then File.Delete(m_strRecord)
        Registry.CurrentUser.DeleteSubKeyTree(SETTINGS & "\QCAM", False)
        Using k = Registry.CurrentUser.CreateSubKey(SETTINGS & "\QCAM")
            k.SetValue("ExportFolder", m_strIni)
            k.SetValue("ExportImageFolder", Path.Combine(m_strOut, "img"))
            k.SetValue("Command", Path.Combine(m_strBin, "QCAM.exe"))
        End Using
        Using k = Registry.CurrentUser.CreateSubKey(SETTINGS)
            k.SetValue("ApplDir", m_strOut)
        End Using
        Host.Start(Path.Combine(m_strBin, "sample", "kitchen.scene.xml"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopHost()
        Registry.CurrentUser.DeleteSubKeyTree(SETTINGS & "\QCAM", False)
        Try
            Directory.Delete(m_strOut, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>Runs the export behind the licence check, the dialog answered by act.</summary>
    Private Function Export(Optional ByVal act As Action(Of dlgExportQCAM) = Nothing) As List(Of String)
        Using driver As New DialogDriver
            driver.Answer(Of dlgExportQCAM)(Sub(f)
                                               If act IsNot Nothing Then act(f)
                                               f.btnExport.PerformClick()
                                           End Sub)
            Call New ExportToQCAM().StartExport2QCAM(Host.Hook())
            Return driver.Messages
        End Using
    End Function

    Private Function IniFiles() As String()
        If Not Directory.Exists(m_strIni) Then Return New String() {}
        Return Directory.GetFiles(m_strIni, "*.ini", SearchOption.AllDirectories).
            Select(Function(f) f.Substring(m_strIni.Length + 1).Replace("\", "/")).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>What the CAM program was handed, once it has recorded strExpected (it runs on its own).</summary>
    Private Function Received(ByVal strExpected As String) As String
        Dim strText As String = ""
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do While sw.ElapsedMilliseconds < 20000
            Try
                If File.Exists(m_strRecord) Then strText = File.ReadAllText(m_strRecord)
            Catch ex As IOException
            End Try
            If strText.Contains(strExpected) Then Exit Do
            Threading.Thread.Sleep(200)
        Loop
        Return strText
    End Function

    <Fact>
    Public Sub DragDropStart_RefusesWithoutAValidLicence()
        ' A licence file the verifier refuses, in the application folder.
        File.WriteAllText(Path.Combine(m_strOut, "JalsarioEng.lic"), "not a licence")
        Using driver As New DialogDriver
            Host.Drop("ElriNia.ExportToQCAM", "OnDragDropStartExport2QCAM", Host.Hook())
            Assert.Contains(driver.Messages, Function(m) m.StartsWith("LicenseFile is not valid !"))
        End Using
        Assert.Empty(IniFiles())
    End Sub

    <Fact>
    Public Sub Export_WritesAnIniPerPart_AndHandsTheFolderToTheCamProgram()
        Export()

        ' The cabinet's parts and the worktop marked TBEXP; not the part excluded by its "-" name,
        ' nor the plinth (neither a group nor marked).
        Assert.Equal({"Kitchen/Back_5.ini", "Kitchen/Bottom_4.ini", "Kitchen/Rail_7.ini", "Kitchen/Side left_2.ini",
                      "Kitchen/Side right_3.ini", "Kitchen/Worktop TBEXP_10.ini"}, IniFiles())
        Dim strText = File.ReadAllText(Path.Combine(m_strIni, "Kitchen", "Side right_3.ini"))
        Assert.StartsWith("#" & Environment.NewLine & "# **** Jalsario Engineering Export System ****", strText)
        Assert.Contains("ExportVersion = 19.0", strText)
        Assert.EndsWith("#End Of File" & Environment.NewLine, strText)

        Dim strReceived = Received("Worktop TBEXP_10.ini")
        Assert.Contains("ARG " & Path.Combine(m_strIni, "Kitchen").Replace("/", "\"), strReceived.Replace("/", "\"))
        Assert.Contains("INI " & Path.Combine(m_strIni, "Kitchen", "Side left_2.ini"), strReceived)
    End Sub

    <Fact>
    Public Sub Export_NamesTheFilesByPartNumber_InACabinetFolder_WhenAsked()
        Export(Sub(f)
                   f.ToggleFileAsPartNumber.Checked = True
                   f.ComboExportMode.SelectedIndex = 2
               End Sub)

        ' A part without a part number keeps its name behind "NC_".
        Assert.Equal({"Kitchen/Base cabinet/BACK.ini", "Kitchen/Base cabinet/NC_Bottom_4.ini", "Kitchen/Base cabinet/RAIL.ini",
                      "Kitchen/Base cabinet/SIDE-L.ini", "Kitchen/Base cabinet/SIDE-R.ini", "Kitchen/WT-1200.ini"}, IniFiles())
        Assert.True(JalsarioMain.Utils.GetQCAMFileNameAsCodePart)
        Assert.Equal(2, JalsarioMain.Utils.GetQCAMExportStructureFolder)
    End Sub

    <Fact>
    Public Sub Export_WritesTheAskedGeometryAndImageFiles()
        Export(Sub(f)
                   f.ToggleExportACIS.Checked = True
                   f.ToggleExportPanelImage.Checked = True
               End Sub)

        Dim strScene = Path.Combine(m_strIni, "Kitchen")
        Dim strImages = Path.Combine(m_strOut, "img", "Kitchen")
        Assert.True(File.Exists(Path.Combine(strScene, "Side left_2.sat")))
        Assert.False(File.Exists(Path.Combine(strScene, "Side left_2.stp")))
        Assert.True(File.Exists(Path.Combine(strImages, "Side left_2.jpg")))
        Assert.True(File.Exists(Path.Combine(strImages, "Worktop TBEXP_10.jpg")))
        ' The cabinet's own image, which its parts name.
        Assert.True(File.Exists(Path.Combine(strImages, "Base cabinet.jpg")))
        Dim strText = File.ReadAllText(Path.Combine(strScene, "Bottom_4.ini"))
        Assert.Contains("PathImmagine|" & Path.Combine(m_strOut, "img") & "\Kitchen\Base cabinet.jpg", strText)
        Assert.Contains("PathImmagine|" & Environment.NewLine, File.ReadAllText(Path.Combine(strScene, "Worktop TBEXP_10.ini")))
    End Sub

    <Fact>
    Public Sub Export_DrillsTheHolesOfTheHardwareFirst_WhenAsked()
        Export(Sub(f) f.ToggleUpdateHolesBeforeExport.Checked = True)

        Assert.True(JalsarioMain.Utils.IsOKToUpdateHolesBefore)
        ' The hinge's drill feature reaches into the left side: the drill library cut its hole
        ' there before the export. The hinge itself is hardware, not exported.
        Assert.Contains(Host.Find("Side left").Children, Function(c) c.Name.StartsWith("HOLE_HWDRILL"))
        Assert.DoesNotContain(IniFiles(), Function(f) f.Contains("Hinge"))
    End Sub

    <Fact>
    Public Sub Export_MarksTheElementsFirst_WhenAsked()
        Using driver As New DialogDriver
            driver.Answer(Of dlgExportQCAM)(Sub(f)
                                               f.ToggleMarkElements.Checked = True
                                               f.btnExport.PerformClick()
                                           End Sub)
            ' 013's numbering dialog, accepted as it comes.
            driver.Answer(Of CydeZo.dlgCount)(Sub(f) CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick())
            Call New ExportToQCAM().StartExport2QCAM(Host.Hook())
        End Using

        Assert.True(JalsarioMain.Utils.IsMarkElementsActive)
        ' The numbers the marking gave replace the scene's own identifiers (P1, P1-SL).
        Dim strText = File.ReadAllText(Path.Combine(m_strIni, "Kitchen", "Side left_2.ini"))
        Assert.Matches("GARDENIA_ID\|\d{3}\r?\nGARDENIA_IDCODE\|\d{3}\r?\n", strText)
    End Sub

    <Fact>
    Public Sub Export_SkipsAPartTheUserUnchecks_AndMarksItExcluded()
        Export(Sub(f)
                   Dim cNode = FindNode(f.TreeList.Nodes, "Rail")
                   cNode.CheckedState = CheckState.Unchecked
                   Assert.Equal("-Rail <RAIL>", cNode.Text)
               End Sub)

        Assert.Equal("-Rail", Host.Find("7").Name)
        Assert.DoesNotContain("Kitchen/Rail_7.ini", IniFiles())
        Assert.Contains("Kitchen/Bottom_4.ini", IniFiles())
    End Sub

    <Fact>
    Public Sub Dialog_ListsEachPartOfTheCabinetOnce_AndNoFeature()
        Dim cTexts As New List(Of String)
        Export(Sub(f) cTexts.AddRange(NodeTexts(f.TreeList.Nodes)))
        ' The rail lies in the cabinet; the shelf holes are a feature of the left side.
        Assert.Single(cTexts, "Rail <RAIL>")
        Assert.DoesNotContain("Shelf holes <>", cTexts)
    End Sub

    <Theory>
    <InlineData("Drawers 450")>
    <InlineData("Drawers")>
    Public Sub Dialog_ListsACabinetInACabinetUnderItsOwnNode_AndTheRestAfterIt(ByVal strParent As String)
        ' 013's kitchen, its cabinet "Base 600" directly in the other cabinet or in its drawers assembly.
        Host.App.OpenFile(Path.Combine(m_strBin, "cydezo.scene.xml"), False)
        Dim e = Host.Find("Base 600")
        e.Parent.Children.Remove(e)
        Host.Doc.Add(Host.Find(strParent), e)
        Dim cKeys As New List(Of String)
        Dim strInner As String = Nothing
        Export(Sub(f)
                   cKeys.AddRange(NodeKeys(f.TreeList.Nodes))
                   strInner = String.Join(" ", f.TreeList.GetNodeByKey("CABINET_100").Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().Select(Function(n) n.Key))
               End Sub)
        Assert.Equal("PANEL_101 PANEL_102 PANEL_103 PANEL_104 PANEL_111", strInner)
        Assert.Equal(cKeys.Distinct().Count(), cKeys.Count)
        Assert.Contains("PART_300", cKeys)
        ' The ten panels, and the foot (hardware at the top) as the export takes it.
        Assert.Equal(11, IniFiles().Length)
    End Sub

    <Fact>
    Public Sub Export_PartsAfterASubCabinet_NameTheirOwnCabinetsImage()
        ' 013's kitchen, its cabinet "Base 600" the first child of "Drawers 450", before that cabinet's own parts.
        Host.App.OpenFile(Path.Combine(m_strBin, "cydezo.scene.xml"), False)
        Dim e = Host.Find("Base 600"), p = Host.Find("Drawers 450")
        e.Parent.Children.Remove(e)
        Host.Doc.Add(p, e)
        p.Children.Remove(e)
        p.Children.Insert(0, e)
        Export(Sub(f) f.ToggleExportPanelImage.Checked = True)

        Dim strImages = Path.Combine(m_strOut, "img") & "\Kitchen\"
        Dim image = Function(strPart As String) File.ReadAllLines(Directory.GetFiles(m_strIni, strPart & ".ini", SearchOption.AllDirectories).Single()).
            Single(Function(l) l.StartsWith("PathImmagine|")).Substring(13)
        Assert.Equal(strImages & "Base 600.jpg", image("Back_104"))
        Assert.Equal(strImages & "Drawers 450.jpg", image("Side left_201"))
        Assert.Equal(strImages & "Drawers 450.jpg", image("Drawer front_221"))
    End Sub

    <Fact>
    Public Sub Dialog_LetsTheUserDeselectTheSelectedNode()
        Dim ex As Exception = Nothing
        Export(Sub(f)
                   Dim cNode = FindNode(f.TreeList.Nodes, "Rail")
                   cNode.Selected = True
                   ex = Record.Exception(Sub() cNode.Selected = False)
               End Sub)
        Assert.Null(ex)
        Assert.Contains("Kitchen/Rail_7.ini", IniFiles())
    End Sub

    <Fact>
    Public Sub Export_ThatFails_GivesBackTheSceneAndClosesItsProgressDialog()
        ' A file named like the scene stands where the export makes the scene's folder.
        Directory.CreateDirectory(m_strIni)
        File.WriteAllText(Path.Combine(m_strIni, "Kitchen"), "")
        Dim ex = Record.Exception(Sub() Export())

        Assert.IsType(Of IOException)(ex)
        Assert.All({"Base cabinet", "Worktop TBEXP", "Plinth"}, Sub(n) Assert.False(Host.Find(n).Suppressed, n))
        Assert.Null(OpenForm(Of dlgExportProgress)())
    End Sub

    Private Shared Function NodeKeys(ByVal cNodes As Infragistics.Win.UltraWinTree.TreeNodesCollection) As IEnumerable(Of String)
        Return cNodes.SelectMany(Function(n) {n.Key}.Concat(NodeKeys(n.Nodes)))
    End Function

    Private Shared Function NodeTexts(ByVal cNodes As Infragistics.Win.UltraWinTree.TreeNodesCollection) As IEnumerable(Of String)
        Return cNodes.SelectMany(Function(n) {n.Text}.Concat(NodeTexts(n.Nodes)))
    End Function

    <Fact>
    Public Sub Dialog_StoresItsOptions_AndWritesTheProjectProperties()
        ' A file of an earlier export in the scene's folder.
        Directory.CreateDirectory(Path.Combine(m_strIni, "Kitchen"))
        File.WriteAllText(Path.Combine(m_strIni, "Kitchen", "Old_99.ini"), "")
        Export(Sub(f)
                   Assert.Equal("K-104", f.txtProject.Text)
                   f.ToggleEraseFolder.Checked = True
                   f.txtDirImg.Text = Path.Combine(m_strOut, "images")
                   f.txtTitle.Text = "Kitchen 2027"
                   f.txtClient.Text = ""
                   For Each c As TextBox In {f.txtDirImg, f.txtTitle, f.txtClient}
                       c.Focus()
                       Validate(c)
                   Next
               End Sub)

        Assert.True(JalsarioMain.Utils.GetQCAMEraseFolderBeforeToExport)
        Assert.False(File.Exists(Path.Combine(m_strIni, "Kitchen", "Old_99.ini")))
        Assert.Equal(Path.Combine(m_strOut, "images"), JalsarioMain.Utils.GetQCAMExportImageFolder)
        Dim cProps As IZCustomDocPropertiesMgr = Host.Doc.CustomDocPropertiesMgr
        Assert.Equal("Kitchen 2027", cProps.Item("GARDENIATitle"))
        Assert.Equal(" ", cProps.Item("GARDENIAClient"))
        ' The INI files carry the document's project data.
        Dim strText = File.ReadAllText(Path.Combine(m_strIni, "Kitchen", "Bottom_4.ini"))
        Assert.Contains("Project|K-104" & Environment.NewLine, strText)
    End Sub

    <Fact>
    Public Sub ExportPart_ReturnsTheIniTextOfThePart()
        Dim cElement As IZElement = Host.Find("Side left")
        Dim strText As String
        Using driver As New DialogDriver
            strText = New ExportToQCAM().ExportPart(cElement, Host.Find("Side left").TreeShape).ToString
            ' The multi-hole feature is no extrusion: no error box for it.
            Assert.Empty(driver.Messages)
        End Using
        Dim lines = strText.Split({Environment.NewLine}, StringSplitOptions.None)

        Assert.Equal("# Element Name  : Side left", lines(3))
        Assert.Equal("# Element Path  : Base cabinet\Side left\", lines(4))
        Assert.Equal("# Scene Name    : Kitchen", lines(5))
        Assert.Equal("ExportVersion = 19.0", lines(8))
        ' The BOM: the cabinet, the part, its identifiers, quantity (the cabinet counts 2) and the
        ' custom properties other than the identifiers.
        AssertSection(lines, "[DATIASSEMBLAGGIO]", "ParteNumero|CAB-600", "Descrizione|Base cabinet 600", "PathImmagine|")
        AssertSection(lines, "[DATIGENERALI]", "ParteNumero|SIDE-L", "Descrizione|Left side", "GARDENIA_ID|P1",
                      "GARDENIA_IDCODE|P1-SL", "Num_RIP|2")
        Assert.Contains("Title|Kitchen 2026", lines)
        Assert.Contains("Client|Casa Bianchi", lines)
        AssertSection(lines, "[DATIAGGIUNTIVI]", "NElementi|1", "Custom2|Finish|Matt")
        ' The panel, its covers and the two active borders of four.
        AssertSection(lines, "[DatiPannello]", "Materiale |Oak 18", "Tipo Materiale |Chipboard", "Prezzo Unitario |12.5",
                      "Direzione Vena |1", "Scarto |0.1")
        Dim iCovers = Array.IndexOf(lines, "[Impiallacciature]")
        Assert.StartsWith("Impiallacciatura0|1|Oak veneer|Veneer|0.6|1|A|", lines(iCovers + 1))
        Assert.StartsWith("Impiallacciatura1|0|", lines(iCovers + 2))
        Dim iBorders = Array.IndexOf(lines, "[Bordature]")
        ' Along the panel's 560 mm edge at its origin, then the opposite edge; the first is the
        ' reference edge.
        Assert.Equal("NElementi|2", lines(iBorders + 1))
        Assert.Equal("Bordo0|0.000000|0.000000|0.000000|560.000000|0.000000|0.000000|2.000000|0.0000000000|-1.0000000000|0.0000000000|ABS oak|ABS|1|0|1|a|", lines(iBorders + 2))
        Assert.Equal("Bordo2|560.000000|720.000000|0.000000|0.000000|720.000000|0.000000|1.000000|0.0000000000|1.0000000000|0.0000000000|ABS oak|ABS|2|0|0|c|", lines(iBorders + 3))
        Assert.StartsWith("LatoAppoggio|0.000000|0.000000|0.000000|560.000000|0.000000|0.000000|", lines(iBorders + 4))
        ' The row of three shelf holes, 5 mm wide and 12 mm deep, 32 mm apart from 37,300 on the
        ' panel's top face.
        Dim iHoles = Array.IndexOf(lines, "#IShape Name :|Shelf holes")
        Assert.Equal("NSerieFori|1", lines(iHoles + 1))
        Assert.StartsWith("DefForo|0|32.000000|", lines(iHoles + 2))
        Assert.EndsWith("|5.000000|0.0000000000|0.0000000000|1.0000000000|3", lines(iHoles + 2))
        Assert.Equal("Serie_1|37.000000|300.000000|18.000000|37.000000|364.000000|18.000000|3|12.000000", lines(iHoles + 3))
        ' The row is no extrusion too: nothing follows it.
        Assert.Equal("#End Of File", lines(iHoles + 4))
        Assert.Equal("#End Of File", lines.Last(Function(l) l <> ""))
    End Sub

    ''' <summary>The INI lines ExportPart writes for a part of the scene of panels moved and turned.</summary>
    Private Shared Function PlacedIni(ByVal strPart As String) As String()
        Host.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "placed.scene.xml"))
        Dim strText = New ExportToQCAM().ExportPart(Host.Find(strPart), Host.Find(strPart).TreeShape).ToString
        Return strText.Split({Environment.NewLine}, StringSplitOptions.None)
    End Function

    <Fact>
    Public Sub ExportPart_WritesFeatureProfilesInThePartsFrame_WhereverThePartStands()
        ' The side stands turned at 1000,200,50; its hinge hole's 35 x 35 box starts at 100,50,5 of
        ' the side.
        Dim lines = PlacedIni("Side")
        Dim i = Array.IndexOf(lines, "#IShape Name :|Hinge hole|")
        Assert.Equal("POrg|100.000000|50.000000|5.000000", lines(i + 6))
        Assert.Equal("Linea2|135.000000|50.000000|5.000000|135.000000|85.000000|5.000000|", lines(i + 8))
        ' The groove's path (700 x 4) sits in its multi-slot feature at 0,549,8 of the floor.
        lines = PlacedIni("Floor")
        i = Array.IndexOf(lines, "[Profilo]")
        Assert.Equal("POrg|0.000000|549.000000|8.000000", lines(i + 2))
        Assert.Equal("Linea1|0.000000|549.000000|8.000000|700.000000|549.000000|8.000000|", lines(i + 3))
    End Sub

    <Fact>
    Public Sub ExportPart_WritesFeatureNormalsInThePartsFrame_OnATurnedPanel()
        ' The shelf holes and the hinge hole go into the side's top face: along the side's +Z.
        Dim lines = PlacedIni("Side")
        Assert.EndsWith("|5.000000|0.0000000000|0.0000000000|1.0000000000|0", lines.Single(Function(l) l.StartsWith("DefForo|")))
        Assert.Contains("Foro_1|13.000000|0.0000000000|0.0000000000|1.0000000000|0", lines)
        Assert.Contains("Estrusione|0.0000000000|0.0000000000|1.0000000000|", lines)
    End Sub

    <Fact>
    Public Sub ExportPart_WritesAHoleThatIsThePartsFirstFeature()
        ' The desk top (at z 725) has no body feature: its 60 x 40 through hole at 570,500 comes first.
        Dim lines = PlacedIni("Top")
        Dim i = Array.IndexOf(lines, "#IShape Name :|Cable hole|")
        Assert.Equal("Foro_1|25.000000|0.0000000000|0.0000000000|1.0000000000|0", lines(i + 3))
        Assert.Equal("POrg|570.000000|500.000000|0.000000", lines(i + 6))
        Assert.Equal("Linea2|630.000000|500.000000|0.000000|630.000000|540.000000|0.000000|", lines(i + 8))
    End Sub

    <Fact>
    Public Sub ExportPart_WritesEachHoleGroupsOwnAdditionalValues()
        ' Two rows of holes in one panel: the first with pitch 3 (additional diameter 8, 2 holes,
        ' depth 4), the second with pitch 0, which has no additional values.
        Dim strRow = "<feature id=""{0}"" name=""Row {0}"" size=""5 37 12"" position=""37 {1} 18"" shapeType=""compound""><shape><component kind=""triVariable"">" &
            "<variable kind=""2"" index=""0"" value=""JalsarioEng"" /><variable kind=""2"" index=""1"" value=""MHoleComponent"" />" &
            "<variable kind=""1"" index=""11"" value=""1"" type=""int"" /><variable kind=""1"" index=""17"" value=""1"" type=""int"" />" &
            "<variable kind=""1"" index=""20"" value=""{2}"" type=""int"" /><variable kind=""1"" index=""23"" value=""{3}"" type=""double"" />" &
            "<variable kind=""1"" index=""24"" value=""{4}"" type=""double"" /><variable kind=""1"" index=""25"" value=""{5}"" type=""double"" />" &
            "<variable kind=""1"" index=""26"" value=""5"" type=""double"" /><variable kind=""1"" index=""27"" value=""12"" type=""double"" />" &
            "<variable kind=""1"" index=""28"" value=""2"" type=""int"" /></component></shape>" &
            "<feature id=""{0}1"" name=""Hole {0}.1"" size=""5 5 12"" /><feature id=""{0}2"" name=""Hole {0}.2"" size=""5 5 12"" position=""0 32 0"" /></feature>"
        Dim strScene = Path.Combine(m_strOut, "rows.scene.xml")
        File.WriteAllText(strScene, "<scene name=""Rows""><part id=""1"" name=""Side"" size=""560 720 18"">" &
                          "<attributeSet name=""OKEPanello""><attribute name=""Material"" value=""Oak 18"" /></attributeSet>" &
                          "<feature id=""10"" name=""Body"" size=""560 720 18"" />" &
                          String.Format(strRow, 11, 100, 3, 8, 2, 4) & String.Format(strRow, 12, 400, 0, 0, 0, 0) & "</part></scene>")
        Host.Start(strScene)
        Dim lines = New ExportToQCAM().ExportPart(Host.Find("Side"), Host.Find("Side").TreeShape).ToString.Split({Environment.NewLine}, StringSplitOptions.None)

        Dim cDefs = lines.Where(Function(l) l.StartsWith("DefForo|")).ToArray()
        Assert.Equal(2, cDefs.Length)
        Assert.StartsWith("DefForo|3|0.000000|0.000000|8.000000|2.000000|4.000000|5.000000|", cDefs(0))
        Assert.StartsWith("DefForo|0|0.000000|0.000000|0.000000|0.000000|0.000000|5.000000|", cDefs(1))
    End Sub

    <Fact>
    Public Sub Export_ImagesShowWhatTheExporterLeavesVisible()
        Export(Sub(f) f.ToggleExportPanelImage.Checked = True)

        ' A panel's image shows the panel alone, the cabinet's image the cabinet.
        Dim img = Function(strName As String) File.ReadAllBytes(Path.Combine(m_strOut, "img", "Kitchen", strName & ".jpg"))
        Assert.NotEqual(img("Side left_2"), img("Bottom_4"))
        Assert.NotEqual(img("Bottom_4"), img("Base cabinet"))
    End Sub

    Private Shared Sub AssertSection(ByVal lines As String(), ByVal strHead As String, ParamArray expected As String())
        Dim i = Array.IndexOf(lines, strHead)
        Assert.True(i >= 0, strHead & " missing")
        Assert.Equal(expected, lines.Skip(i + 1).Take(expected.Length).ToArray())
    End Sub

    Private Shared Function FindNode(ByVal cNodes As Infragistics.Win.UltraWinTree.TreeNodesCollection, ByVal strName As String) As Infragistics.Win.UltraWinTree.UltraTreeNode
        For i As Integer = 0 To cNodes.Count - 1
            If cNodes.Item(i).Text.StartsWith(strName & " <") Then Return cNodes.Item(i)
            Dim cFound = FindNode(cNodes.Item(i).Nodes, strName)
            If cFound IsNot Nothing Then Return cFound
        Next
        Return Nothing
    End Function

    ''' <summary>Raises Validated as leaving the box does.</summary>
    Private Shared Sub Validate(ByVal c As Control)
        Dim m = GetType(Control).GetMethod("OnValidated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        m.Invoke(c, New Object() {EventArgs.Empty})
    End Sub
End Class
