Partial Class dlgBOM
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla all'interno dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBOM))
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblPartNumber = New System.Windows.Forms.Label()
        Me.ToggleAssAsPart = New System.Windows.Forms.CheckBox()
        Me.lblPN = New System.Windows.Forms.Label()
        Me.GridData = New System.Windows.Forms.DataGridView()
        Me.ToggleCount = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToggleCountMan = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtPartNumber = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtClient = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtCodeClient = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtCodeProduction = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.txtPrjDescription = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtRevision = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtProject = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerTree = New System.Windows.Forms.SplitContainer()
        Me.TreeList = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.tbMain = New System.Windows.Forms.ToolStrip()
        Me.tsBtnCreateBOM = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnCreateBOMDrawers = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnCreateBOMCabinets = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ExportCabinetBOMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportHardwareBOMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCabinetListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCoverListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportPicturesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnCreateBOMMaterial = New System.Windows.Forms.ToolStripButton()
        Me.tsDropDownUpdateBOMMaterial = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsMenuUpdateBOMMat = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsUpdateBOMMatNoSensoVena = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetFiltersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnMarkElement = New System.Windows.Forms.ToolStripDropDownButton()
        Me.MenuMarkAllElements = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMarkByCabinet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbtnStartQNest = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnStartQPlan = New System.Windows.Forms.ToolStripButton()
        Me.tsLockUnlock = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TsLockPN = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnlockPartNumbersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnlockByOKECODEIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsCheckElements = New System.Windows.Forms.ToolStripButton()
        Me.TabProperties = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToggleCountMan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        CType(Me.SplitContainerTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerTree.Panel1.SuspendLayout()
        Me.SplitContainerTree.Panel2.SuspendLayout()
        Me.SplitContainerTree.SuspendLayout()
        CType(Me.TreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain.SuspendLayout()
        CType(Me.TabProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.lblPartNumber)
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleAssAsPart)
        Me.UltraTabPageControl1.Controls.Add(Me.lblPN)
        Me.UltraTabPageControl1.Controls.Add(Me.GridData)
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleCount)
        Me.UltraTabPageControl1.Controls.Add(Me.Label2)
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleCountMan)
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Controls.Add(Me.txtQty)
        Me.UltraTabPageControl1.Controls.Add(Me.Label19)
        Me.UltraTabPageControl1.Controls.Add(Me.txtDescription)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPartNumber)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'lblPartNumber
        '
        resources.ApplyResources(Me.lblPartNumber, "lblPartNumber")
        Me.lblPartNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblPartNumber.Image = My.Resources.Resources.unlock
        Me.lblPartNumber.Name = "lblPartNumber"
        Me.ToolTip.SetToolTip(Me.lblPartNumber, resources.GetString("lblPartNumber.ToolTip"))
        '
        'ToggleAssAsPart
        '
        resources.ApplyResources(Me.ToggleAssAsPart, "ToggleAssAsPart")
        Me.ToggleAssAsPart.Name = "ToggleAssAsPart"
        Me.ToggleAssAsPart.UseVisualStyleBackColor = True
        '
        'lblPN
        '
        resources.ApplyResources(Me.lblPN, "lblPN")
        Me.lblPN.BackColor = System.Drawing.Color.Transparent
        Me.lblPN.Name = "lblPN"
        '
        'GridData
        '
        resources.ApplyResources(Me.GridData, "GridData")
        Me.GridData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridData.Name = "GridData"
        '
        'ToggleCount
        '
        resources.ApplyResources(Me.ToggleCount, "ToggleCount")
        Me.ToggleCount.BackColor = System.Drawing.Color.Transparent
        Me.ToggleCount.Name = "ToggleCount"
        Me.ToggleCount.UseVisualStyleBackColor = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'ToggleCountMan
        '
        resources.ApplyResources(Me.ToggleCountMan, "ToggleCountMan")
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.Image = My.Resources.Resources.I003
        Appearance3.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance3.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.ToggleCountMan.Appearance = Appearance3
        Me.ToggleCountMan.BackColor = System.Drawing.Color.Transparent
        Me.ToggleCountMan.BackColorInternal = System.Drawing.Color.Transparent
        Me.ToggleCountMan.ButtonStyle = CType(4, Infragistics.Win.UIElementButtonStyle)
        Me.ToggleCountMan.Name = "ToggleCountMan"
        Me.ToggleCountMan.Style = CType(1, Infragistics.Win.EditCheckStyle)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'txtQty
        '
        resources.ApplyResources(Me.txtQty, "txtQty")
        Me.txtQty.Name = "txtQty"
        Me.txtQty.ReadOnly = True
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Name = "Label19"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.Name = "txtDescription"
        '
        'txtPartNumber
        '
        resources.ApplyResources(Me.txtPartNumber, "txtPartNumber")
        Me.txtPartNumber.Name = "txtPartNumber"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.UltraPanel1)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'UltraPanel1
        '
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtDate)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label13)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtClient)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label12)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtCodeClient)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label11)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtCodeProduction)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label10)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtState)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtPrjDescription)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtAuthor)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label3)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtVersion)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label4)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtRevision)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label5)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtProject)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label6)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtTitle)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label7)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label9)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.UltraPanel1, "UltraPanel1")
        Me.UltraPanel1.Name = "UltraPanel1"
        '
        'txtDate
        '
        resources.ApplyResources(Me.txtDate, "txtDate")
        Me.txtDate.Name = "txtDate"
        '
        'Label13
        '
        Me.Label13.AutoEllipsis = True
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Name = "Label13"
        '
        'txtClient
        '
        resources.ApplyResources(Me.txtClient, "txtClient")
        Me.txtClient.Name = "txtClient"
        '
        'Label12
        '
        Me.Label12.AutoEllipsis = True
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        '
        'txtCodeClient
        '
        resources.ApplyResources(Me.txtCodeClient, "txtCodeClient")
        Me.txtCodeClient.Name = "txtCodeClient"
        '
        'Label11
        '
        Me.Label11.AutoEllipsis = True
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'txtCodeProduction
        '
        resources.ApplyResources(Me.txtCodeProduction, "txtCodeProduction")
        Me.txtCodeProduction.Name = "txtCodeProduction"
        '
        'Label10
        '
        Me.Label10.AutoEllipsis = True
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Name = "Label10"
        '
        'txtState
        '
        resources.ApplyResources(Me.txtState, "txtState")
        Me.txtState.Name = "txtState"
        '
        'txtPrjDescription
        '
        resources.ApplyResources(Me.txtPrjDescription, "txtPrjDescription")
        Me.txtPrjDescription.Name = "txtPrjDescription"
        '
        'txtAuthor
        '
        resources.ApplyResources(Me.txtAuthor, "txtAuthor")
        Me.txtAuthor.Name = "txtAuthor"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'txtVersion
        '
        resources.ApplyResources(Me.txtVersion, "txtVersion")
        Me.txtVersion.Name = "txtVersion"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'txtRevision
        '
        resources.ApplyResources(Me.txtRevision, "txtRevision")
        Me.txtRevision.Name = "txtRevision"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'txtProject
        '
        resources.ApplyResources(Me.txtProject, "txtProject")
        Me.txtProject.Name = "txtProject"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        '
        'SplitContainerMain
        '
        resources.ApplyResources(Me.SplitContainerMain, "SplitContainerMain")
        Me.SplitContainerMain.Name = "SplitContainerMain"
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.SplitContainerTree)
        Me.SplitContainerMain.Panel2Collapsed = True
        '
        'SplitContainerTree
        '
        resources.ApplyResources(Me.SplitContainerTree, "SplitContainerTree")
        Me.SplitContainerTree.Name = "SplitContainerTree"
        '
        'SplitContainerTree.Panel1
        '
        Me.SplitContainerTree.Panel1.Controls.Add(Me.TreeList)
        Me.SplitContainerTree.Panel1.Controls.Add(Me.tbMain)
        '
        'SplitContainerTree.Panel2
        '
        Me.SplitContainerTree.Panel2.Controls.Add(Me.TabProperties)
        '
        'TreeList
        '
        Me.TreeList.AllowDrop = True
        resources.ApplyResources(Me.TreeList, "TreeList")
        Me.TreeList.HideSelection = False
        Me.TreeList.ImageList = Me.ImageListTree
        Me.TreeList.Name = "TreeList"
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.[Single]
        Me.TreeList.Override = Override1
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbMain
        '
        Me.tbMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tbMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnCreateBOM, Me.tsBtnCreateBOMDrawers, Me.tsBtnCreateBOMCabinets, Me.ToolStripSeparator4, Me.tsbtnCreateBOMMaterial, Me.tsDropDownUpdateBOMMaterial, Me.ToolStripSeparator3, Me.tsbtnMarkElement, Me.tsbtnStartQNest, Me.tsbtnStartQPlan, Me.tsLockUnlock, Me.ToolStripSeparator2, Me.tsCheckElements})
        resources.ApplyResources(Me.tbMain, "tbMain")
        Me.tbMain.Name = "tbMain"
        Me.tbMain.Stretch = True
        '
        'tsBtnCreateBOM
        '
        Me.tsBtnCreateBOM.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsBtnCreateBOM, "tsBtnCreateBOM")
        Me.tsBtnCreateBOM.Name = "tsBtnCreateBOM"
        '
        'tsBtnCreateBOMDrawers
        '
        Me.tsBtnCreateBOMDrawers.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsBtnCreateBOMDrawers, "tsBtnCreateBOMDrawers")
        Me.tsBtnCreateBOMDrawers.Image = My.Resources.Resources.DrawersBom
        Me.tsBtnCreateBOMDrawers.Name = "tsBtnCreateBOMDrawers"
        '
        'tsBtnCreateBOMCabinets
        '
        Me.tsBtnCreateBOMCabinets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnCreateBOMCabinets.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportCabinetBOMToolStripMenuItem, Me.ExportHardwareBOMToolStripMenuItem, Me.ExportCabinetListToolStripMenuItem, Me.ExportCoverListToolStripMenuItem, Me.ExportPicturesToolStripMenuItem})
        Me.tsBtnCreateBOMCabinets.Image = My.Resources.Resources.BOMExcel
        resources.ApplyResources(Me.tsBtnCreateBOMCabinets, "tsBtnCreateBOMCabinets")
        Me.tsBtnCreateBOMCabinets.Name = "tsBtnCreateBOMCabinets"
        '
        'ExportCabinetBOMToolStripMenuItem
        '
        Me.ExportCabinetBOMToolStripMenuItem.Image = My.Resources.Resources.tree_shelf
        resources.ApplyResources(Me.ExportCabinetBOMToolStripMenuItem, "ExportCabinetBOMToolStripMenuItem")
        Me.ExportCabinetBOMToolStripMenuItem.Name = "ExportCabinetBOMToolStripMenuItem"
        '
        'ExportHardwareBOMToolStripMenuItem
        '
        Me.ExportHardwareBOMToolStripMenuItem.Image = My.Resources.Resources.HWL_object
        resources.ApplyResources(Me.ExportHardwareBOMToolStripMenuItem, "ExportHardwareBOMToolStripMenuItem")
        Me.ExportHardwareBOMToolStripMenuItem.Name = "ExportHardwareBOMToolStripMenuItem"
        '
        'ExportCabinetListToolStripMenuItem
        '
        Me.ExportCabinetListToolStripMenuItem.Image = My.Resources.Resources.assembly_cabinet
        resources.ApplyResources(Me.ExportCabinetListToolStripMenuItem, "ExportCabinetListToolStripMenuItem")
        Me.ExportCabinetListToolStripMenuItem.Name = "ExportCabinetListToolStripMenuItem"
        '
        'ExportCoverListToolStripMenuItem
        '
        Me.ExportCoverListToolStripMenuItem.Image = My.Resources.Resources.panel_cover
        resources.ApplyResources(Me.ExportCoverListToolStripMenuItem, "ExportCoverListToolStripMenuItem")
        Me.ExportCoverListToolStripMenuItem.Name = "ExportCoverListToolStripMenuItem"
        '
        'ExportPicturesToolStripMenuItem
        '
        Me.ExportPicturesToolStripMenuItem.Checked = True
        Me.ExportPicturesToolStripMenuItem.CheckOnClick = True
        Me.ExportPicturesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ExportPicturesToolStripMenuItem, "ExportPicturesToolStripMenuItem")
        Me.ExportPicturesToolStripMenuItem.Name = "ExportPicturesToolStripMenuItem"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tsbtnCreateBOMMaterial
        '
        Me.tsbtnCreateBOMMaterial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbtnCreateBOMMaterial, "tsbtnCreateBOMMaterial")
        Me.tsbtnCreateBOMMaterial.Name = "tsbtnCreateBOMMaterial"
        '
        'tsDropDownUpdateBOMMaterial
        '
        Me.tsDropDownUpdateBOMMaterial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDropDownUpdateBOMMaterial.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsMenuUpdateBOMMat, Me.tsUpdateBOMMatNoSensoVena, Me.SetFiltersToolStripMenuItem})
        resources.ApplyResources(Me.tsDropDownUpdateBOMMaterial, "tsDropDownUpdateBOMMaterial")
        Me.tsDropDownUpdateBOMMaterial.Image = My.Resources.Resources.I014
        Me.tsDropDownUpdateBOMMaterial.Name = "tsDropDownUpdateBOMMaterial"
        '
        'tsMenuUpdateBOMMat
        '
        Me.tsMenuUpdateBOMMat.Name = "tsMenuUpdateBOMMat"
        resources.ApplyResources(Me.tsMenuUpdateBOMMat, "tsMenuUpdateBOMMat")
        '
        'tsUpdateBOMMatNoSensoVena
        '
        Me.tsUpdateBOMMatNoSensoVena.Name = "tsUpdateBOMMatNoSensoVena"
        resources.ApplyResources(Me.tsUpdateBOMMatNoSensoVena, "tsUpdateBOMMatNoSensoVena")
        '
        'SetFiltersToolStripMenuItem
        '
        Me.SetFiltersToolStripMenuItem.Name = "SetFiltersToolStripMenuItem"
        resources.ApplyResources(Me.SetFiltersToolStripMenuItem, "SetFiltersToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'tsbtnMarkElement
        '
        Me.tsbtnMarkElement.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnMarkElement.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMarkAllElements, Me.MenuMarkByCabinet})
        Me.tsbtnMarkElement.Image = My.Resources.Resources.I00A
        resources.ApplyResources(Me.tsbtnMarkElement, "tsbtnMarkElement")
        Me.tsbtnMarkElement.Name = "tsbtnMarkElement"
        '
        'MenuMarkAllElements
        '
        Me.MenuMarkAllElements.Name = "MenuMarkAllElements"
        resources.ApplyResources(Me.MenuMarkAllElements, "MenuMarkAllElements")
        '
        'MenuMarkByCabinet
        '
        Me.MenuMarkByCabinet.Name = "MenuMarkByCabinet"
        resources.ApplyResources(Me.MenuMarkByCabinet, "MenuMarkByCabinet")
        '
        'tsbtnStartQNest
        '
        Me.tsbtnStartQNest.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbtnStartQNest.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnStartQNest.Image = My.Resources.Resources.QNest
        resources.ApplyResources(Me.tsbtnStartQNest, "tsbtnStartQNest")
        Me.tsbtnStartQNest.Name = "tsbtnStartQNest"
        '
        'tsbtnStartQPlan
        '
        Me.tsbtnStartQPlan.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbtnStartQPlan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnStartQPlan.Image = My.Resources.Resources.QPlan
        resources.ApplyResources(Me.tsbtnStartQPlan, "tsbtnStartQPlan")
        Me.tsbtnStartQPlan.Name = "tsbtnStartQPlan"
        '
        'tsLockUnlock
        '
        Me.tsLockUnlock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsLockUnlock.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsLockPN, Me.UnlockPartNumbersToolStripMenuItem, Me.UnlockByOKECODEIDToolStripMenuItem})
        resources.ApplyResources(Me.tsLockUnlock, "tsLockUnlock")
        Me.tsLockUnlock.Image = My.Resources.Resources.Lock24
        Me.tsLockUnlock.Name = "tsLockUnlock"
        '
        'TsLockPN
        '
        Me.TsLockPN.Image = My.Resources.Resources.Lock24
        Me.TsLockPN.Name = "TsLockPN"
        resources.ApplyResources(Me.TsLockPN, "TsLockPN")
        '
        'UnlockPartNumbersToolStripMenuItem
        '
        Me.UnlockPartNumbersToolStripMenuItem.Image = My.Resources.Resources.UnLock24
        Me.UnlockPartNumbersToolStripMenuItem.Name = "UnlockPartNumbersToolStripMenuItem"
        resources.ApplyResources(Me.UnlockPartNumbersToolStripMenuItem, "UnlockPartNumbersToolStripMenuItem")
        '
        'UnlockByOKECODEIDToolStripMenuItem
        '
        Me.UnlockByOKECODEIDToolStripMenuItem.Image = My.Resources.Resources.UnLock24
        Me.UnlockByOKECODEIDToolStripMenuItem.Name = "UnlockByOKECODEIDToolStripMenuItem"
        resources.ApplyResources(Me.UnlockByOKECODEIDToolStripMenuItem, "UnlockByOKECODEIDToolStripMenuItem")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'tsCheckElements
        '
        Me.tsCheckElements.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCheckElements.Image = My.Resources.Resources.CheckCabinet
        resources.ApplyResources(Me.tsCheckElements, "tsCheckElements")
        Me.tsCheckElements.Name = "tsCheckElements"
        '
        'TabProperties
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Control
        Appearance1.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.TabProperties.ClientAreaAppearance = Appearance1
        Me.TabProperties.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabProperties.Controls.Add(Me.UltraTabPageControl1)
        Me.TabProperties.Controls.Add(Me.UltraTabPageControl2)
        resources.ApplyResources(Me.TabProperties, "TabProperties")
        Me.TabProperties.Name = "TabProperties"
        Me.TabProperties.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Appearance2.BackColor = System.Drawing.SystemColors.Control
        Appearance2.BorderAlpha = Infragistics.Win.Alpha.Opaque
        UltraTab1.Appearance = Appearance2
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        Me.TabProperties.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsStatusLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tsStatusLabel
        '
        Me.tsStatusLabel.Name = "tsStatusLabel"
        resources.ApplyResources(Me.tsStatusLabel, "tsStatusLabel")
        Me.tsStatusLabel.Spring = True
        '
        'dlgBOM
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainerMain)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBOM"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToggleCountMan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.PerformLayout()
        Me.UltraPanel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerMain.ResumeLayout(False)
        Me.SplitContainerTree.Panel1.ResumeLayout(False)
        Me.SplitContainerTree.Panel1.PerformLayout()
        Me.SplitContainerTree.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTree.ResumeLayout(False)
        CType(Me.TreeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain.ResumeLayout(False)
        Me.tbMain.PerformLayout()
        CType(Me.TabProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabProperties.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
