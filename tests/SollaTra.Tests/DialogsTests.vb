Imports System.IO
Imports IronCADHost
Imports HostScene
Imports SollaTra

''' <summary>
''' The hardware dialogs, opened as the program opens them: the placement dialog from a
''' double-click on placed hardware, the replacement dialog and the library manager from just
''' behind their licence check (the drop handler's start, with the page of the scene).
''' </summary>
Public Class DialogsTests
    Inherits HostTest
    Implements IDisposable

    ''' <summary>
    ''' Folder the placement dialog writes its setting, configuration and user-list files to; tests
    ''' register those files for removal.
    ''' </summary>
    Private ReadOnly m_strData As String = Path.Combine(TestLibrary.BinFolder, "Library", "Hardware", "Data")
    ''' <summary>
    ''' Folder of the hinge models; tests copy Hinge.ics here under other names.
    ''' </summary>
    Private ReadOnly m_strHinges As String = Path.Combine(TestLibrary.BinFolder, "Library", "Hardware", "Models", "Hinges")
    ''' <summary>
    ''' Files to delete after the host closes; a path that was never written is skipped by the
    ''' Exists check.
    ''' </summary>
    Private ReadOnly m_cCleanup As New List(Of String)

    ''' <summary>Closes the host, then removes the library files a test wrote.</summary>
    Private Sub DisposeTest() Implements IDisposable.Dispose
        ' Deletion runs only after the base Dispose has closed the host.
        MyBase.Dispose()
        For Each strFile As String In m_cCleanup
            If File.Exists(strFile) Then File.Delete(strFile)
        Next
    End Sub

    ''' <summary>Raises a protected event method of a control, as the user's action does.</summary>
    Private Shared Sub Raise(ByVal ctl As Control, ByVal strMethod As String, ByVal e As EventArgs)
        ' GetMethod by name alone suits the On... methods used here, which have one overload each;
        ' invoking them runs the control's handlers as real input would, and DoEvents then lets
        ' posted messages run.
        GetType(Control).GetMethod(strMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns Handled: True means the control's handler refused the key or consumed it, as with
    ''' Enter.
    ''' </summary>
    Private Shared Function Key(ByVal ctl As Control, ByVal c As Char) As Boolean
        Dim e As New KeyPressEventArgs(c)
        Raise(ctl, "OnKeyPress", e)
        Return e.Handled
    End Function

    ''' <summary>
    ''' Runs the action on the next dialog of type T once it is open (the dialogs a button shows
    ''' modally), as the user answering it.
    ''' </summary>
    Private Shared Sub WhenOpen(Of T As Form)(ByVal action As Action(Of T), Optional ByVal strTypeName As String = Nothing)
        ' A button that shows a dialog modally blocks the test inside PerformClick, so a UI timer
        ' polling every 50 ms answers the dialog from within that modal loop; it must be set up
        ' before the click.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' strTypeName filters by runtime type name, needed when T is
                                   ' only Form and the wanted window is a message box form.
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) strTypeName Is Nothing OrElse x.GetType().Name = strTypeName)
                                   ' A form can be listed in OpenForms before it is shown, so the
                                   ' tick waits for Visible.
                                   If f Is Nothing OrElse Not f.Visible Then Exit Sub
                                   ' Stopped and disposed before the action, so an action that
                                   ' itself opens a modal dialog cannot make this tick run again.
                                   timer.Stop()
                                   timer.Dispose()
                                   action(f)
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function LastNode(ByVal tree As Infragistics.Win.UltraWinTree.UltraTree) As Infragistics.Win.UltraWinTree.UltraTreeNode
        ' Takes the last child of the first root node; it throws if the tree is empty or the root
        ' has no children.
        Dim root = tree.Nodes(0)
        Return root.Nodes(root.Nodes.Count - 1)
    End Function

    ''' <summary>Drops the hinge on the left side and opens the placement dialog on it.</summary>
    Private Function EditHinge(ByRef dlg As dlgHWPlacement) As Hardware
        ' DoubleClick returns the Hardware its handler built; dlg is ByRef so the caller gets both
        ' the dialog and the hardware.
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))
        Dim cHardware As Hardware = Host.DoubleClick("20")
        dlg = OpenForm(Of dlgHWPlacement)()
        Assert.NotNull(dlg)
        Return cHardware
    End Function

    <Fact>
    Public Sub Placement_EditConfirmedWithOk_PlacesAndKeepsTheNewValues()
        Dim dlg As dlgHWPlacement = Nothing
        EditHinge(dlg)
        ' Each value is committed with Enter, which writes it into the configuration.
        dlg.txtN.Text = "3"
        Key(dlg.txtN, ChrW(Keys.Enter))
        dlg.txtConfZ.Text = "4"
        Key(dlg.txtConfZ, ChrW(Keys.Enter))
        ' The drop put it 40 from the face's vertex at y 0, local Y running along +y.
        dlg.txtY.Text = "25"
        Key(dlg.txtY, ChrW(Keys.Enter))
        ' OK places the hardware again with the confirmed values.
        dlg.btnOk.PerformClick()

        Dim hinge = Elem("20")
        ' Three elements give three children, and the name carries the count in brackets.
        Assert.Equal(3, hinge.Children.Count)
        Assert.Equal("Hinge [3]", hinge.Name)
        ' The Y of 25 is compared to 6 decimal places.
        Assert.Equal(25.0, JalsarioMain.Utils.GetShapePositionY(hinge.Shape), 6)
        ' Opened again, the dialog shows what was confirmed.
        Host.DoubleClick("20")
        Assert.Equal("3", OpenForm(Of dlgHWPlacement)().txtN.Text)
        Assert.Equal("4", OpenForm(Of dlgHWPlacement)().txtConfZ.Text)
        Assert.Equal("25", OpenForm(Of dlgHWPlacement)().txtY.Text)
    End Sub

    <Fact>
    Public Sub Placement_SettingSavedAndTakenBack()
        ' Both the xml and its xsd paths are registered; any that the save does not write are
        ' skipped at cleanup.
        m_cCleanup.Add(Path.Combine(m_strData, "HWSettingListV14.xml"))
        m_cCleanup.Add(Path.Combine(m_strData, "HWSettingListV14.xsd"))
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)
        ' Mode 0 with step 48 is the setting that gets saved.
        cHardware.Item(0).Mode = 0
        cHardware.Item(0).StepDist = 48

        ' Saved as a new setting; the list shows it.
        Dim nSettings As Integer
        ' Registered before the click, which returns only after the timer has closed the list.
        WhenOpen(Of dlgSettingList)(Sub(f)
                                         nSettings = f.TreeLibrary.Nodes(0).Nodes.Count
                                         f.btnCancel.PerformClick()
                                     End Sub)
        dlg.BtnAddNewSetting.PerformClick()
        ' One node: the setting just saved, so the list started without any.
        Assert.Equal(1, nSettings)

        ' Picked from the list, it sets the values of the configuration again.
        cHardware.Item(0).StepDist = 96
        WhenOpen(Of dlgSettingList)(Sub(f)
                                         LastNode(f.TreeLibrary).Selected = True
                                         f.btnOk.PerformClick()
                                     End Sub)
        ' LastNode selects the newest entry, the one just saved.
        dlg.BtnOpenSettingList.PerformClick()
        ' The picked setting restores 48 in the configuration and in the step combo alike.
        Assert.Equal(48, cHardware.Item(0).StepDist)
        Assert.Equal("48", dlg.ComboStep.Text)
    End Sub

    <Fact>
    Public Sub Placement_UserListSavedAndOpenedAgain()
        m_cCleanup.Add(Path.Combine(m_strData, "UserList", "Two hinges.xml"))
        m_cCleanup.Add(Path.Combine(m_strData, "UserList", "Two hinges.xsd"))
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)
        ' A new configuration is added beside the first.
        dlg.BtnNewConf.PerformClick()
        Assert.Equal(2, cHardware.Configurations.Count)

        ' Answers the name prompt the save button opens with "Two hinges".
        WhenOpen(Of dlgSetName)(Sub(f)
                                     f.txtName.Text = "Two hinges"
                                     f.btnOk.PerformClick()
                                 End Sub)
        dlg.BtnAddNewUserList.PerformClick()
        ' Removed after saving, so the two configurations seen later must come from the list file.
        dlg.BtnRemoveConf.PerformClick()
        Assert.Equal(1, cHardware.Configurations.Count)

        WhenOpen(Of dlgHWUserList)(Sub(f)
                                        LastNode(f.TreeLibrary).Selected = True
                                        f.btnOk.PerformClick()
                                    End Sub)
        dlg.btnOpenHWList.PerformClick()
        ' Opening the list restores both configurations and a tab for each.
        Assert.Equal(2, cHardware.Configurations.Count)
        Assert.Equal(2, dlg.TabConfigs.TabPages.Count)
    End Sub

    <Fact>
    Public Sub Placement_BrowsePicksTheHardwareInTheLibrary()
        Dim strNewFile As String = Path.Combine(m_strHinges, "Hinge B.ics")
        ' Copied with overwrite so a file left by an earlier run does not make the copy fail.
        File.Copy(Path.Combine(m_strHinges, "Hinge.ics"), strNewFile, True)
        m_cCleanup.Add(strNewFile)
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)

        WhenOpen(Of dlgHWLibraryMgr)(Sub(f)
                                          ' The category is reached by fixed positions under the
                                          ' "MAIN" node and expanded before its element nodes are
                                          ' searched.
                                          Dim cCategory = f.TreeLibrary.GetNodeByKey("MAIN").Nodes(0).Nodes(0)
                                          cCategory.Expanded = True
                                          cCategory.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().First(Function(n) n.Text = "Hinge B").Selected = True
                                          f.BtnTreeOk.PerformClick()
                                      End Sub)
        ' Browse opens the library manager modally; the timer picks "Hinge B" and confirms.
        dlg.btnBrowseComponent.PerformClick()

        ' Name, file and folder are all taken from the picked library node.
        Assert.Equal("Hinge B", cHardware.Item(0).HWName)
        Assert.Equal("Hinge B.ics", cHardware.Item(0).HWFileName)
        Assert.Equal("Hinges", cHardware.Item(0).HWDir)
        Assert.Equal("Hinge B", dlg.txtHWName.Text)
    End Sub

    <Fact>
    Public Sub Placement_ConfigurationSavedAndLoadedAgain()
        m_cCleanup.Add(Path.Combine(m_strData, "HWConfigurationsV14.xml"))
        m_cCleanup.Add(Path.Combine(m_strData, "HWConfigurationsV14.xsd"))
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)

        ' A new grid of two configurations, saved under a name.
        dlg.btnAddNewConfig.PerformClick()
        Assert.True(dlg.GroupConfig.Visible)
        ' A second record; Item(1) is its configuration, given thickness 19 to be found again
        ' after loading.
        dlg.btnAddNewRecord.PerformClick()
        cHardware.Item(1).Thickness = 19
        dlg.txtConfigName.Text = "Doors"
        dlg.btnSaveConfig.PerformClick()
        ' After saving, the combo shows the saved name.
        Assert.Equal("Doors", dlg.ComboConfig.Text)

        ' Back to one configuration, then the saved one is picked.
        dlg.BtnCloseConfig.PerformClick()
        Assert.False(dlg.GroupConfig.Visible)
        ' The second configuration is removed by hand, so the two seen after selecting "Doors"
        ' come from the saved one.
        cHardware.Configurations.RemoveAt(1)
        ' Selecting in the combo loads the named configuration and shows the grid again.
        dlg.ComboConfig.SelectedItem = "Doors"

        Assert.True(dlg.GroupConfig.Visible)
        Assert.Equal(2, cHardware.Configurations.Count)
        Assert.Equal(19, cHardware.Item(1).Thickness)
        Assert.Equal(2, dlg.GridConfig.Rows.Count)
    End Sub

    <Fact>
    Public Sub Placement_ConfigurationFileSavedAndLoadedAgain()
        m_cCleanup.Add(Path.Combine(m_strData, "Configurations", "Hinges 3.xmls"))
        m_cCleanup.Add(Path.Combine(m_strData, "Configurations", "Hinges 3.xsds"))
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)
        dlg.btnAddNewConfig.PerformClick()
        cHardware.Item(0).StartDistance = 80

        ' Save-as shows a naming group; its OK writes the file and hides the group.
        dlg.btnSaveAsConfig.PerformClick()
        dlg.txtNewConfigName.Text = "Hinges 3"
        dlg.btnOKSave.PerformClick()
        Assert.False(dlg.GroupSaveConfig.Visible)

        ' Overwritten with 10 so that the load's restore of 80 is visible.
        cHardware.Item(0).StartDistance = 10
        ' Load shows a file combo; the same OK button then confirms the load.
        dlg.btnLoadConfig.PerformClick()
        dlg.ComboLoadConfig.SelectedItem = "Hinges 3"
        dlg.btnOKSave.PerformClick()

        Assert.Equal(80, cHardware.Item(0).StartDistance)
        ' The loaded file's name becomes the configuration name.
        Assert.Equal("Hinges 3", dlg.txtConfigName.Text)
    End Sub

    <Fact>
    Public Sub Placement_NumericFieldsAcceptOnlyNumbers()
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)

        ' Elements: digits only.
        dlg.txtN.Text = ""
        ' A digit is accepted; a point and a letter are refused.
        Assert.False(Key(dlg.txtN, "5"c))
        Assert.True(Key(dlg.txtN, "."c))
        Assert.True(Key(dlg.txtN, "a"c))
        ' Distances: one separator, no minus; positions may be negative.
        dlg.txtD0.Text = "12,5"
        Assert.True(Key(dlg.txtD0, "."c))
        Assert.True(Key(dlg.txtD0, "-"c))
        dlg.txtX.Text = "3"
        ' Position fields accept a minus and Backspace.
        Assert.False(Key(dlg.txtX, "-"c))
        Assert.False(Key(dlg.txtX, ChrW(Keys.Back)))

        ' Enter writes the value into the configuration, a comma being a decimal point.
        dlg.txtD0.Text = "150,5"
        Assert.True(Key(dlg.txtD0, ChrW(Keys.Enter)))
        Assert.Equal(150.5, cHardware.Item(0).StartDistance)
        dlg.txtN.Text = "4"
        Key(dlg.txtN, ChrW(Keys.Enter))
        ' Elements takes the integer 4 through the same Enter path.
        Assert.Equal(4, cHardware.Item(0).Elements)
    End Sub

    <Fact>
    Public Sub Placement_GridCellsTakeAllAndEndOfPanel()
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)
        dlg.btnAddNewConfig.PerformClick()
        ' Non-zero values are set first, so the 0 and MAXLEN results can only come from the grid
        ' cells.
        cHardware.Item(0).Thickness = 18
        cHardware.Item(0).Length = 400

        ' Thickness "all" fits any panel: 0.
        dlg.GridConfig.CurrentCell = dlg.GridConfig.Rows(0).Cells("Thickness")
        Raise(dlg.GridConfig, "OnClick", EventArgs.Empty)
        Assert.True(dlg.ComboTh.Visible)
        ' A letter typed into the thickness combo is refused.
        Assert.True(Key(dlg.ComboTh, "x"c))
        dlg.ComboTh.Text = Global.SollaTra.My.Resources.SN_ALL
        ' OnValidated is what commits the combo's text to the configuration and hides the editor.
        Raise(dlg.ComboTh, "OnValidated", EventArgs.Empty)
        Assert.Equal(0, cHardware.Item(0).Thickness)
        Assert.False(dlg.ComboTh.Visible)

        ' Length "end of panel" fits any length.
        dlg.GridConfig.CurrentCell = dlg.GridConfig.Rows(0).Cells("Length")
        Raise(dlg.GridConfig, "OnClick", EventArgs.Empty)
        dlg.ComboLen.Text = Global.SollaTra.My.Resources.SN_ENDOFPANEL
        Raise(dlg.ComboLen, "OnValidated", EventArgs.Empty)
        ' The end-of-panel text stores MAXLEN as a double.
        Assert.Equal(CDbl(Hardware.MAXLEN), cHardware.Item(0).Length)

        ' A step typed in the grid.
        dlg.GridConfig.CurrentCell = dlg.GridConfig.Rows(0).Cells("Step")
        Raise(dlg.GridConfig, "OnClick", EventArgs.Empty)
        dlg.ComboCStep.Text = "64"
        ' A number typed in the step combo is committed the same way.
        Raise(dlg.ComboCStep, "OnValidated", EventArgs.Empty)
        Assert.Equal(64, cHardware.Item(0).StepDist)
    End Sub

    <Fact>
    Public Sub Placement_RotationButtonsTurnTheHardwareByQuarters()
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)
        ' Starts from a known rotation so each click can be checked as a quarter turn.
        cHardware.Item(0).SetRotation(0, 0, 1, 0)

        dlg.btnRotZ.PerformClick()
        ' One click gives 90 with RotationZ 1, a second gives 180, and the button's Tag keeps the
        ' last angle as text.
        Assert.Equal(90, cHardware.Item(0).AngleRotation, 6)
        Assert.Equal(1, cHardware.Item(0).RotationZ, 6)
        dlg.btnRotZ.PerformClick()
        Assert.Equal(180, cHardware.Item(0).AngleRotation, 6)
        Assert.Equal("180", dlg.btnRotZ.Tag)
    End Sub

    <Fact>
    Public Sub Placement_DirectionSwitchMovesTheParamExpressionToTheOtherAxis()
        Dim dlg As dlgHWPlacement = Nothing
        Dim cHardware = EditHinge(dlg)
        dlg.TxtParamX.Text = "L-10"
        ' Enter commits "L-10" as the X expression.
        Key(dlg.TxtParamX, ChrW(Keys.Enter))

        ' The radio click may post work, so DoEvents runs before checking.
        dlg.OptDirectionY.PerformClick()
        Application.DoEvents()
        ' Moving to Y clears the X expression in the hardware and moves the text to txtParamY;
        ' switching back reverses this.
        Assert.Equal("", cHardware.GetParamExpression_X())
        Assert.Equal({"", "L-10"}, {dlg.TxtParamX.Text, dlg.txtParamY.Text})
        ' Back along X, the expression is on X again.
        dlg.OptDirectionX.PerformClick()
        Application.DoEvents()
        Assert.Equal("", cHardware.GetParamExpression_Y())
        Assert.Equal({"L-10", ""}, {dlg.TxtParamX.Text, dlg.txtParamY.Text})
    End Sub

    <Fact>
    Public Sub Preview_ShowsAModelOfAFolderWithAnAccent()
        ' A folder whose name has a non-ASCII character, beside the Hinges folder.
        Dim strDir As String = Path.Combine(Path.GetDirectoryName(m_strHinges), "Cerniere à")
        Directory.CreateDirectory(strDir)
        Try
            File.Copy(Path.Combine(m_strHinges, "Hinge.ics"), Path.Combine(strDir, "Hinge.ics"))
            ' Preview files for the copied model are made in a new scene document before the
            ' dialog looks for them.
            Call New CreatePreview().CreatePreviewShape(App.OpenNewDoc(interop.ValvaVik.eZDocType.Z_SCENE, False, True, ""), Path.Combine(strDir, "Hinge.ics"), True)
            ' As the placement and replacement dialogs open it.
            Using dlg As New dlgHWPreview With {.ICBaseApp = App, .SelectedHWDir = "Cerniere à", .SelectedHW = "Hinge.ics"}
                dlg.Show(Host.Frame)
                Application.DoEvents()
                Assert.True(dlg.ViewportLayout1.Visible)
                ' The viewport must be visible and hold entities, meaning the preview was actually
                ' loaded.
                Assert.NotEmpty(dlg.ViewportLayout1.Entities)
            End Using
        Finally
            Directory.Delete(strDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Replacement_ReplacesTheHardwareWithAnotherElement()
        Dim strNewFile As String = Path.Combine(m_strHinges, "Hinge B.ics")
        File.Copy(Path.Combine(m_strHinges, "Hinge.ics"), strNewFile, True)
        m_cCleanup.Add(strNewFile)
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))

        ' What the replacement drop starts once its licence check passed.
        Dim dlg As New dlgHWReplacement
        ' Built on the dropped element's shape.
        dlg.Hardware = New Hardware(Elem("20").Shape)
        dlg.ICBaseApp = App
        dlg.Show()
        Application.DoEvents()

        ' The hinge's row in the structural hardware; its new element is picked in the library.
        Dim cGroup = dlg.TreeHWComp.Nodes(0).Nodes(0)
        Assert.Equal("Hinge", cGroup.Cells("Element").Value)
        PickNewElement(dlg, cGroup, "Hinge B")
        ' The picked name is written into the row's NewElement cell.
        Assert.Equal("Hinge B", cGroup.Cells("NewElement").Value)

        dlg.btnOk.PerformClick()

        Dim hinge = Elem("20")
        ' The new name carries the count of placements in brackets.
        Assert.Equal("Hinge B[2]", hinge.Name)
        ' Every placement is renamed to the new element.
        Assert.All(hinge.Children, Sub(c) Assert.Equal("Hinge B", c.Name))
        Dim cIZElement As interop.ValvaVik.IZElement = hinge
        ' The "HWConfig_0" attribute set records the new model's file and library folder.
        Dim cConfig = cIZElement.AttributeMgr.GetAttributeSet("HWConfig_0")
        Assert.Equal("Hinge B.ics", cConfig.Item("FileName").AttributeValue)
        Assert.Equal("Hinges", cConfig.Item("LibDirName").AttributeValue)
    End Sub

    <Fact>
    Public Sub Replacement_KeepsTheHardwareWhenTheNewElementDoesNotLoad()
        ' The new element's file is not a model the host can read.
        Dim strNewFile As String = Path.Combine(m_strHinges, "Hinge B.ics")
        ' Text instead of a model, so loading the new element fails.
        File.WriteAllText(strNewFile, "not a model")
        m_cCleanup.Add(strNewFile)
        ' Tab 0 is the replace tab.
        Dim dlg = OpenReplacement(0)

        Dim cGroup = dlg.TreeHWComp.Nodes(0).Nodes(0)
        PickNewElement(dlg, cGroup, "Hinge B")
        dlg.btnOk.PerformClick()

        Dim hinge = Elem("20")
        ' Still two children, all named "Hinge": a failed load leaves the hardware unchanged.
        Assert.Equal(2, hinge.Children.Count)
        Assert.All(hinge.Children, Sub(c) Assert.Equal("Hinge", c.Name))
    End Sub

    ''' <summary>Picks strName in the library drop-down as the new element of the hardware row cRow.</summary>
    Private Shared Sub PickNewElement(ByVal dlg As dlgHWReplacement, ByVal cRow As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal strName As String)
        ' The text box's Tag carries the target cell, into which the dialog writes the picked
        ' name.
        dlg.txtNewElement.Tag = cRow.Cells("NewElement")
        dlg.txtNewElement.Visible = True
        Dim cCategory = dlg.TreeLibrary.GetNodeByKey("MAIN").Nodes(0).Nodes(0)
        cCategory.Expanded = True
        ' The drop-down is opened by the first button inside txtNewElement.
        dlg.txtNewElement.Controls.OfType(Of Button)().First().PerformClick()
        Application.DoEvents()
        ' Selecting the node is the pick itself; no OK is pressed.
        cCategory.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().First(Function(n) n.Text = strName).Selected = True
    End Sub

    ''' <summary>Opens the replacement dialog on the dropped hinge, on tab iTab (0 replace, 1 reload, 2 type).</summary>
    Private Function OpenReplacement(ByVal iTab As Integer, Optional ByVal beforeOpen As Action = Nothing) As dlgHWReplacement
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))
        ' beforeOpen runs after the drop and before the dialog reads the hardware, so a test can
        ' change the scene the dialog will see.
        If beforeOpen IsNot Nothing Then beforeOpen()
        Dim dlg As New dlgHWReplacement
        dlg.Hardware = New Hardware(Elem("20").Shape)
        dlg.ICBaseApp = App
        dlg.Show()
        ' The tab is selected after Show, once the dialog has loaded.
        dlg.UltraTabMain.Tabs(iTab).Selected = True
        Application.DoEvents()
        Return dlg
    End Function

    ''' <summary>A mouse click on a cell of a tree.</summary>
    Private Shared Sub ClickCell(ByVal tree As Infragistics.Win.UltraWinTree.UltraTree, ByVal cell As Infragistics.Win.UltraWinTree.UltraTreeNodeCell)
        ' The cell's UI element gives its drawn rectangle; an empty one means the cell is not on
        ' screen and a click would miss.
        Dim rect As Drawing.Rectangle = cell.UIElement.Rect
        Assert.False(rect.IsEmpty)
        ' Integer division gives the centre point, for example width 80 gives an x offset of 40.
        Raise(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2, 0))
    End Sub

    <Fact>
    Public Sub Replacement_ReloadsTheCheckedHardware()
        ' One placement is removed before opening, so the reload tab has a missing placement to
        ' restore.
        Dim dlg = OpenReplacement(1, Sub() Elem("20").Children(0).Remove())
        Dim hinge = Elem("20")

        ' The hinge's placement checked for reloading.
        Dim cGroup = dlg.TreeHWReload.Nodes(0).Nodes(0)
        Dim cPlacement As Infragistics.Win.UltraWinTree.UltraTreeNode = cGroup.Nodes(0)
        ' The row is placement number 1.
        Assert.Equal(1, CInt(cPlacement.Cells("Num").Value))
        cPlacement.Cells("Reload").Value = True
        dlg.btnOk.PerformClick()

        ' Reloading brings the hinge back to two children.
        Assert.Equal(2, hinge.Children.Count)
    End Sub

    <Fact>
    Public Sub Replacement_ChangesTheTypeOfTheHardware()
        Dim dlg = OpenReplacement(2)

        ' The type cell of the hinge's row takes the combo; cosmetic is picked for its placements.
        Dim cGroup = dlg.TreeHWType.Nodes(0).Nodes(0)
        ' Clicking the TypeNew cell shows the combo over it.
        ClickCell(dlg.TreeHWType, cGroup.Cells("TypeNew"))
        Assert.True(dlg.ComboHWType.Visible)
        dlg.ComboHWType.SelectedIndex = 1
        ' Choosing an index hides the combo again.
        Assert.False(dlg.ComboHWType.Visible)
        dlg.btnOk.PerformClick()

        ' Each placement's variable 9 holds 1, the index picked in the combo.
        Assert.All(Elem("20").Children, Sub(c) Assert.Equal(1, CInt(c.Shape.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1).Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value)))
    End Sub

    <Fact>
    Public Sub LibraryManager_SavesAndReadsBackTheElementsProperties()
        Dim strHinge As String = Path.Combine(m_strHinges, "Hinge.ics")
        ' The properties are saved next to the model in a .dsoprops file.
        m_cCleanup.Add(strHinge & ".dsoprops")

        Dim dlg = OpenLibraryManager()
        SelectHinge(dlg)
        dlg.txtPartNumber.Text = "HNG-35B"
        ' The price is typed with a comma.
        dlg.txtPrice.Text = "2,40"
        dlg.txtDescription.Text = "Hinge 35 mm, soft close"
        dlg.ComboHWType.SelectedIndex = 1
        dlg.btnOKSaveHWInfo.PerformClick()
        ' Closed and reopened so the values are read back from the file, not from the dialog's
        ' memory.
        dlg.Close()

        dlg = OpenLibraryManager()
        SelectHinge(dlg)
        Assert.Equal("HNG-35B", dlg.txtPartNumber.Text)
        Assert.Equal("2,40", dlg.txtPrice.Text)
        Assert.Equal("Hinge 35 mm, soft close", dlg.txtDescription.Text)
        Assert.Equal(1, dlg.ComboHWType.SelectedIndex)
    End Sub

    <Fact>
    Public Sub LibraryManager_DeletesTheElementAndItsPreviews()
        Dim strNewFile As String = Path.Combine(m_strHinges, "Hinge B.ics")
        File.Copy(Path.Combine(m_strHinges, "Hinge.ics"), strNewFile, True)
        ' An empty preview file with the _HWD suffix, which the delete must remove along with the
        ' model.
        File.WriteAllText(Path.Combine(m_strHinges, "Hinge B_HWD.obj"), "")
        m_cCleanup.AddRange({strNewFile, Path.Combine(m_strHinges, "Hinge B_HWD.obj")})

        Dim dlg = OpenLibraryManager()
        Dim cCategory = dlg.TreeLibrary.GetNodeByKey("MAIN").Nodes(0).Nodes(0)
        cCategory.Expanded = True
        cCategory.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().First(Function(n) n.Text = "Hinge B").Selected = True
        ' Asked first; answered Yes.
        Dim bAsked As Boolean
        ' T is only Form, so the message box form is matched by type name; its first button is
        ' clicked.
        WhenOpen(Of Form)(Sub(f)
                              bAsked = True
                              f.Controls.OfType(Of Button)().First().PerformClick()
                          End Sub, "MessageBoxForm")
        dlg.DeleteElementToolStripMenuItem.PerformClick()

        Assert.True(bAsked)
        Assert.False(File.Exists(strNewFile))
        Assert.False(File.Exists(Path.Combine(m_strHinges, "Hinge B_HWD.obj")))
        Assert.True(File.Exists(Path.Combine(m_strHinges, "Hinge.ics")))
        ' Only "Hinge" remains in the category.
        Assert.Equal({"Hinge"}, cCategory.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().Select(Function(n) n.Text).ToArray())
    End Sub

    <Fact>
    Public Sub LibraryManager_DeleteKeepsThePreviewsOfOtherElements()
        ' "Hinge B2" starts with "Hinge B", but its previews are its own.
        Dim strNewFile As String = Path.Combine(m_strHinges, "Hinge B.ics")
        File.Copy(Path.Combine(m_strHinges, "Hinge.ics"), strNewFile, True)
        Dim strOther As String = Path.Combine(m_strHinges, "Hinge B2.ics")
        File.Copy(Path.Combine(m_strHinges, "Hinge.ics"), strOther, True)
        File.WriteAllText(Path.Combine(m_strHinges, "Hinge B2.obj"), "")
        File.WriteAllText(Path.Combine(m_strHinges, "Hinge B2_HWD.mtl"), "")
        m_cCleanup.AddRange({strNewFile, strOther, Path.Combine(m_strHinges, "Hinge B2.obj"), Path.Combine(m_strHinges, "Hinge B2_HWD.mtl")})

        Dim dlg = OpenLibraryManager()
        Dim cCategory = dlg.TreeLibrary.GetNodeByKey("MAIN").Nodes(0).Nodes(0)
        cCategory.Expanded = True
        cCategory.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().First(Function(n) n.Text = "Hinge B").Selected = True
        WhenOpen(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First().PerformClick(), "MessageBoxForm")
        dlg.DeleteElementToolStripMenuItem.PerformClick()

        ' Files that merely share the deleted name as a prefix must be left alone.
        Assert.False(File.Exists(strNewFile))
        Assert.True(File.Exists(Path.Combine(m_strHinges, "Hinge B2.obj")))
        Assert.True(File.Exists(Path.Combine(m_strHinges, "Hinge B2_HWD.mtl")))
    End Sub

    <Fact>
    Public Sub LibraryManager_RecreatePreviewGivesTheHostItsDialogsBack()
        ' The preview files that recreating writes, with and without the _HWD suffix.
        m_cCleanup.AddRange({Path.Combine(m_strHinges, "Hinge.obj"), Path.Combine(m_strHinges, "Hinge.mtl"), Path.Combine(m_strHinges, "Hinge_HWD.obj"), Path.Combine(m_strHinges, "Hinge_HWD.mtl")})
        Dim dlg = OpenLibraryManager()
        SelectHinge(dlg)
        dlg.btnRecreatePreview.PerformClick()

        Assert.True(File.Exists(Path.Combine(m_strHinges, "Hinge.obj")))
        ' SilentMode must be off afterwards, so the host shows its own dialogs again.
        Assert.False(CType(App, interop.ValvaVik.IZBaseAppSetups).SilentMode)
    End Sub

    <Fact>
    Public Sub LibraryManager_ExportListsTheLibraryElements()
        ' Saving the properties writes this file beside the model.
        m_cCleanup.Add(Path.Combine(TestLibrary.BinFolder, "Library", "Hardware", "Models", "Hinges", "Hinge.ics.dsoprops"))
        Dim dlg = OpenLibraryManager()
        SelectHinge(dlg)
        dlg.txtPartNumber.Text = "HNG-35"
        dlg.txtPrice.Text = "2,40"
        dlg.btnOKSaveHWInfo.PerformClick()

        ' As the export fills its sheet: a row per element after the header row.
        Dim workbook As New Infragistics.Documents.Excel.Workbook(Infragistics.Documents.Excel.WorkbookFormat.Excel2007)
        Dim sheet = workbook.Worksheets.Add("HardwareList")
        ' iRow starts at 1, the row after the header, and populateExcelSheet advances it by one
        ' per element, so 2 means a single element was written.
        Dim iRow As Integer = 1
        dlg.populateExcelSheet(App.OpenNewDoc(interop.ValvaVik.eZDocType.Z_SCENE, False, True, ""), sheet, iRow)

        Assert.Equal(2, iRow)
        Assert.Equal("HNG-35", sheet.Rows(1).Cells(0).Value)
        ' The "2,40" price comes back as the number 2.4.
        Assert.Equal(2.4, CDbl(sheet.Rows(1).Cells(1).Value))
        ' Column 5 holds the model's path; only its file name is compared.
        Assert.Equal("Hinge.ics", Path.GetFileName(CStr(sheet.Rows(1).Cells(5).Value)))
    End Sub

    <Fact>
    Public Sub LibraryManager_SearchSelectsTheElementInItsFolder()
        Dim dlg = OpenLibraryManager()
        ' The folders are not open yet: the search opens them.
        dlg.ComboSearch.Text = "ing"
        dlg.btnSearch.PerformClick()

        Assert.Equal("Hinge", dlg.SelectedHW)
        Assert.Equal("Hinges", dlg.SelectedHWDir)
        ' The search term is added to the combo's history.
        Assert.Contains("ing", dlg.ComboSearch.Items.Cast(Of String)())
    End Sub

    ''' <summary>What the library manager's drop starts once its licence check passed.</summary>
    Private Function OpenLibraryManager() As dlgHWLibraryMgr
        Dim dlg As New dlgHWLibraryMgr
        dlg.IronCADApplication = App
        ' PlaceSelectedHW is False so choosing an element in the manager does not place it.
        dlg.PlaceSelectedHW = False
        dlg.Hardware = New Hardware
        dlg.Show()
        Application.DoEvents()
        Return dlg
    End Function

    Private Sub SelectHinge(ByVal dlg As dlgHWLibraryMgr)
        ' Expands the category reached by fixed positions under "MAIN" and selects "Hinge"; First
        ' throws if the node is missing.
        Dim cCategory = dlg.TreeLibrary.GetNodeByKey("MAIN").Nodes(0).Nodes(0)
        cCategory.Expanded = True
        cCategory.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().First(Function(n) n.Text = "Hinge").Selected = True
        Application.DoEvents()
    End Sub

End Class
