Partial Class dlgHWReplacement
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHWReplacement))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim DropDownEditorButton5 As Infragistics.Win.UltraWinEditors.DropDownEditorButton = New Infragistics.Win.UltraWinEditors.DropDownEditorButton()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeColumnSet2 As Infragistics.Win.UltraWinTree.UltraTreeColumnSet = New Infragistics.Win.UltraWinTree.UltraTreeColumnSet()
        Dim UltraTreeNodeColumn2 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn1 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim UltraTreeNodeColumn14 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn9 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn20 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn19 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNode1 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim UltraTreeNode2 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim Override2 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim Override3 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim ScrollBarLook1 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeColumnSet1 As Infragistics.Win.UltraWinTree.UltraTreeColumnSet = New Infragistics.Win.UltraWinTree.UltraTreeColumnSet()
        Dim UltraTreeNodeColumn4 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn3 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim UltraTreeNodeColumn6 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn5 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn12 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNode9 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim UltraTreeNode10 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim Override4 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim Override5 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim ScrollBarLook2 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeColumnSet3 As Infragistics.Win.UltraWinTree.UltraTreeColumnSet = New Infragistics.Win.UltraWinTree.UltraTreeColumnSet()
        Dim UltraTreeNodeColumn10 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim UltraTreeNodeColumn11 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn13 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim UltraTreeNodeColumn15 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn16 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNodeColumn17 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeNode3 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim UltraTreeNode4 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim Override6 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim Override7 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim ScrollBarLook3 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.TreeLibrary = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.ToggleReload = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.txtNewElement = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.TreeHWComp = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.btnPreviewReload = New System.Windows.Forms.Button()
        Me.TreeHWReload = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.btnPreviewType = New System.Windows.Forms.Button()
        Me.ComboHWType = New System.Windows.Forms.ComboBox()
        Me.TreeHWType = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsProgressBar = New System.Windows.Forms.ProgressBar()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.UltraTabMain = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        CType(Me.TreeLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToggleReload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.txtNewElement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeHWComp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.TreeHWReload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.TreeHWType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeLibrary
        '
        resources.ApplyResources(Me.TreeLibrary, "TreeLibrary")
        Me.TreeLibrary.HideSelection = False
        Me.TreeLibrary.ImageList = Me.ImageListTree
        Me.TreeLibrary.Indent = 15
        Me.TreeLibrary.Name = "TreeLibrary"
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.Sort = Infragistics.Win.UltraWinTree.SortType.Ascending
        Me.TreeLibrary.Override = Override1
        Me.TreeLibrary.ShowRootLines = False
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToggleReload
        '
        Me.ToggleReload.BackColor = System.Drawing.Color.Transparent
        Me.ToggleReload.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ToggleReload, "ToggleReload")
        Me.ToggleReload.Name = "ToggleReload"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.btnPreview)
        Me.UltraTabPageControl2.Controls.Add(Me.txtNewElement)
        Me.UltraTabPageControl2.Controls.Add(Me.TreeLibrary)
        Me.UltraTabPageControl2.Controls.Add(Me.TreeHWComp)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'btnPreview
        '
        Me.btnPreview.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnPreview, "btnPreview")
        Me.btnPreview.Image = Global.SollaTra.My.Resources.Resources.config_info
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.TabStop = False
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'txtNewElement
        '
        resources.ApplyResources(Me.txtNewElement, "txtNewElement")
        DropDownEditorButton5.Control = Me.TreeLibrary
        Me.txtNewElement.ButtonsRight.Add(DropDownEditorButton5)
        Me.txtNewElement.Name = "txtNewElement"
        Me.txtNewElement.ReadOnly = True
        Me.txtNewElement.TabStop = False
        Me.txtNewElement.WordWrap = False
        '
        'TreeHWComp
        '
        Appearance1.BackColor = System.Drawing.Color.LightBlue
        Appearance1.BackColorDisabled = System.Drawing.Color.LightBlue
        Me.TreeHWComp.ColumnSettings.ActiveCellAppearance = Appearance1
        Me.TreeHWComp.ColumnSettings.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeColumnSet2.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeColumnSet2.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn2.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn2.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn2.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn2.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.VisibleNodes
        UltraTreeNodeColumn2.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance2.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn2.CellAppearance = Appearance2
        Appearance3.BackColor = System.Drawing.Color.DodgerBlue
        UltraTreeNodeColumn2.HeaderAppearance = Appearance3
        UltraTreeNodeColumn2.Key = "Element"
        UltraTreeNodeColumn2.LayoutInfo.OriginX = 3
        UltraTreeNodeColumn2.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn2.LayoutInfo.PreferredCellSize = New System.Drawing.Size(201, 22)
        UltraTreeNodeColumn2.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(201, 0)
        UltraTreeNodeColumn2.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn2.LayoutInfo.SpanY = 2
        UltraTreeNodeColumn2.SortType = Infragistics.Win.UltraWinTree.SortType.Ascending
        resources.ApplyResources(UltraTreeNodeColumn2, "UltraTreeNodeColumn1")
        UltraTreeNodeColumn1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn1.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn1.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn1.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None
        UltraTreeNodeColumn1.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        UltraTreeNodeColumn1.Key = "PreviewSource"
        UltraTreeNodeColumn1.LayoutInfo.OriginX = 5
        UltraTreeNodeColumn1.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn1.LayoutInfo.PreferredCellSize = New System.Drawing.Size(28, 22)
        UltraTreeNodeColumn1.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(28, 0)
        UltraTreeNodeColumn1.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn1.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn1, "UltraTreeNodeColumn2")
        UltraTreeNodeColumn14.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn14.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn14.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn14.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodes
        UltraTreeNodeColumn14.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance10.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn14.CellAppearance = Appearance10
        Appearance11.BackColor = System.Drawing.Color.Silver
        UltraTreeNodeColumn14.HeaderAppearance = Appearance11
        UltraTreeNodeColumn14.Key = "Num"
        UltraTreeNodeColumn14.LayoutInfo.OriginX = 7
        UltraTreeNodeColumn14.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn14.LayoutInfo.PreferredCellSize = New System.Drawing.Size(46, 22)
        UltraTreeNodeColumn14.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(46, 0)
        UltraTreeNodeColumn14.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn14.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn14, "UltraTreeNodeColumn3")
        UltraTreeNodeColumn9.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn9.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn9.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn9.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodes
        UltraTreeNodeColumn9.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance18.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn9.CellAppearance = Appearance18
        Appearance19.BackColor = System.Drawing.Color.Silver
        UltraTreeNodeColumn9.HeaderAppearance = Appearance19
        UltraTreeNodeColumn9.Key = "Parent"
        UltraTreeNodeColumn9.LayoutInfo.OriginX = 9
        UltraTreeNodeColumn9.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn9.LayoutInfo.PreferredCellSize = New System.Drawing.Size(212, 22)
        UltraTreeNodeColumn9.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(212, 0)
        UltraTreeNodeColumn9.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn9.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn9, "UltraTreeNodeColumn4")
        UltraTreeNodeColumn20.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeNodeColumn20.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn20.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn20.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.VisibleNodes
        UltraTreeNodeColumn20.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance15.BackColor = System.Drawing.Color.LimeGreen
        UltraTreeNodeColumn20.HeaderAppearance = Appearance15
        UltraTreeNodeColumn20.Key = "NewElement"
        UltraTreeNodeColumn20.LayoutInfo.OriginX = 14
        UltraTreeNodeColumn20.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn20.LayoutInfo.PreferredCellSize = New System.Drawing.Size(219, 22)
        UltraTreeNodeColumn20.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(219, 0)
        UltraTreeNodeColumn20.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn20.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn20, "UltraTreeNodeColumn5")
        UltraTreeNodeColumn19.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn19.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn19.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn19.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None
        UltraTreeNodeColumn19.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance17.BackColor = System.Drawing.Color.LimeGreen
        UltraTreeNodeColumn19.HeaderAppearance = Appearance17
        UltraTreeNodeColumn19.Key = "PreviewReplace"
        UltraTreeNodeColumn19.LayoutInfo.OriginX = 16
        UltraTreeNodeColumn19.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn19.LayoutInfo.PreferredCellSize = New System.Drawing.Size(28, 22)
        UltraTreeNodeColumn19.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(28, 0)
        UltraTreeNodeColumn19.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn19.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn19, "UltraTreeNodeColumn6")
        UltraTreeColumnSet2.Columns.Add(UltraTreeNodeColumn2)
        UltraTreeColumnSet2.Columns.Add(UltraTreeNodeColumn1)
        UltraTreeColumnSet2.Columns.Add(UltraTreeNodeColumn14)
        UltraTreeColumnSet2.Columns.Add(UltraTreeNodeColumn9)
        UltraTreeColumnSet2.Columns.Add(UltraTreeNodeColumn20)
        UltraTreeColumnSet2.Columns.Add(UltraTreeNodeColumn19)
        UltraTreeColumnSet2.Key = "Material"
        Me.TreeHWComp.ColumnSettings.ColumnSets.Add(UltraTreeColumnSet2)
        resources.ApplyResources(Me.TreeHWComp, "TreeHWComp")
        Me.TreeHWComp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreeHWComp.Indent = 20
        Me.TreeHWComp.Name = "TreeHWComp"
        Me.TreeHWComp.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Me.TreeHWComp.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.None
        resources.ApplyResources(UltraTreeNode2, "UltraTreeNode2")
        UltraTreeNode2.ForceApplyResources = ""
        UltraTreeNode1.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode2})
        Override2.ShowColumns = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNode1.Override = Override2
        resources.ApplyResources(UltraTreeNode1, "UltraTreeNode1")
        UltraTreeNode1.ForceApplyResources = ""
        Me.TreeHWComp.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode1})
        Override3.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.EditCell
        Override3.ColumnSetIndex = 0
        Override3.Sort = Infragistics.Win.UltraWinTree.SortType.Ascending
        Me.TreeHWComp.Override = Override3
        ScrollBarLook1.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.Office2007
        Me.TreeHWComp.ScrollBarLook = ScrollBarLook1
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.ToggleReload)
        Me.UltraTabPageControl3.Controls.Add(Me.btnPreviewReload)
        Me.UltraTabPageControl3.Controls.Add(Me.TreeHWReload)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'btnPreviewReload
        '
        Me.btnPreviewReload.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnPreviewReload, "btnPreviewReload")
        Me.btnPreviewReload.Image = Global.SollaTra.My.Resources.Resources.config_info
        Me.btnPreviewReload.Name = "btnPreviewReload"
        Me.btnPreviewReload.TabStop = False
        Me.btnPreviewReload.UseVisualStyleBackColor = True
        '
        'TreeHWReload
        '
        Appearance13.BackColor = System.Drawing.Color.LightBlue
        Appearance13.BackColorDisabled = System.Drawing.Color.LightBlue
        Me.TreeHWReload.ColumnSettings.ActiveCellAppearance = Appearance13
        Me.TreeHWReload.ColumnSettings.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeColumnSet1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeColumnSet1.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn4.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn4.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn4.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn4.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.VisibleNodes
        UltraTreeNodeColumn4.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance8.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn4.CellAppearance = Appearance8
        Appearance9.BackColor = System.Drawing.Color.DodgerBlue
        UltraTreeNodeColumn4.HeaderAppearance = Appearance9
        UltraTreeNodeColumn4.Key = "Element"
        UltraTreeNodeColumn4.LayoutInfo.OriginX = 3
        UltraTreeNodeColumn4.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn4.LayoutInfo.PreferredCellSize = New System.Drawing.Size(201, 22)
        UltraTreeNodeColumn4.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(201, 0)
        UltraTreeNodeColumn4.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn4.LayoutInfo.SpanY = 2
        UltraTreeNodeColumn4.SortType = Infragistics.Win.UltraWinTree.SortType.Ascending
        resources.ApplyResources(UltraTreeNodeColumn4, "UltraTreeNodeColumn7")
        UltraTreeNodeColumn3.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn3.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn3.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn3.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None
        UltraTreeNodeColumn3.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        UltraTreeNodeColumn3.Key = "PreviewSource"
        UltraTreeNodeColumn3.LayoutInfo.OriginX = 5
        UltraTreeNodeColumn3.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn3.LayoutInfo.PreferredCellSize = New System.Drawing.Size(28, 22)
        UltraTreeNodeColumn3.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(28, 0)
        UltraTreeNodeColumn3.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn3.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn3, "UltraTreeNodeColumn8")
        UltraTreeNodeColumn6.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn6.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn6.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn6.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodes
        UltraTreeNodeColumn6.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance4.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn6.CellAppearance = Appearance4
        Appearance5.BackColor = System.Drawing.Color.Silver
        UltraTreeNodeColumn6.HeaderAppearance = Appearance5
        UltraTreeNodeColumn6.Key = "Num"
        UltraTreeNodeColumn6.LayoutInfo.OriginX = 7
        UltraTreeNodeColumn6.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn6.LayoutInfo.PreferredCellSize = New System.Drawing.Size(46, 22)
        UltraTreeNodeColumn6.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(46, 0)
        UltraTreeNodeColumn6.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn6.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn6, "UltraTreeNodeColumn9")
        UltraTreeNodeColumn5.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn5.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn5.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn5.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodes
        UltraTreeNodeColumn5.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance6.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn5.CellAppearance = Appearance6
        Appearance7.BackColor = System.Drawing.Color.Silver
        UltraTreeNodeColumn5.HeaderAppearance = Appearance7
        UltraTreeNodeColumn5.Key = "Parent"
        UltraTreeNodeColumn5.LayoutInfo.OriginX = 9
        UltraTreeNodeColumn5.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn5.LayoutInfo.PreferredCellSize = New System.Drawing.Size(212, 22)
        UltraTreeNodeColumn5.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(212, 0)
        UltraTreeNodeColumn5.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn5.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn5, "UltraTreeNodeColumn10")
        UltraTreeNodeColumn12.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeNodeColumn12.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn12.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn12.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        UltraTreeNodeColumn12.DataType = GetType(Boolean)
        UltraTreeNodeColumn12.EditorComponent = Me.ToggleReload
        Appearance16.BackColor = System.Drawing.Color.LimeGreen
        UltraTreeNodeColumn12.HeaderAppearance = Appearance16
        UltraTreeNodeColumn12.Key = "Reload"
        UltraTreeNodeColumn12.LayoutInfo.OriginX = 11
        UltraTreeNodeColumn12.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn12.LayoutInfo.PreferredCellSize = New System.Drawing.Size(148, 22)
        UltraTreeNodeColumn12.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(148, 26)
        UltraTreeNodeColumn12.LayoutInfo.SpanX = 3
        UltraTreeNodeColumn12.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn12, "UltraTreeNodeColumn11")
        UltraTreeColumnSet1.Columns.Add(UltraTreeNodeColumn4)
        UltraTreeColumnSet1.Columns.Add(UltraTreeNodeColumn3)
        UltraTreeColumnSet1.Columns.Add(UltraTreeNodeColumn6)
        UltraTreeColumnSet1.Columns.Add(UltraTreeNodeColumn5)
        UltraTreeColumnSet1.Columns.Add(UltraTreeNodeColumn12)
        UltraTreeColumnSet1.Key = "Material"
        Me.TreeHWReload.ColumnSettings.ColumnSets.Add(UltraTreeColumnSet1)
        resources.ApplyResources(Me.TreeHWReload, "TreeHWReload")
        Me.TreeHWReload.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreeHWReload.Indent = 20
        Me.TreeHWReload.Name = "TreeHWReload"
        Me.TreeHWReload.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Me.TreeHWReload.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.None
        resources.ApplyResources(UltraTreeNode10, "UltraTreeNode10")
        UltraTreeNode10.ForceApplyResources = ""
        UltraTreeNode9.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode10})
        Override4.ShowColumns = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNode9.Override = Override4
        resources.ApplyResources(UltraTreeNode9, "UltraTreeNode9")
        UltraTreeNode9.ForceApplyResources = ""
        Me.TreeHWReload.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode9})
        Override5.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.EditCell
        Override5.ColumnSetIndex = 0
        Me.TreeHWReload.Override = Override5
        ScrollBarLook2.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.Office2007
        Me.TreeHWReload.ScrollBarLook = ScrollBarLook2
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.btnPreviewType)
        Me.UltraTabPageControl1.Controls.Add(Me.ComboHWType)
        Me.UltraTabPageControl1.Controls.Add(Me.TreeHWType)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'btnPreviewType
        '
        Me.btnPreviewType.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnPreviewType, "btnPreviewType")
        Me.btnPreviewType.Image = Global.SollaTra.My.Resources.Resources.config_info
        Me.btnPreviewType.Name = "btnPreviewType"
        Me.btnPreviewType.TabStop = False
        Me.btnPreviewType.UseVisualStyleBackColor = True
        '
        'ComboHWType
        '
        Me.ComboHWType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboHWType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboHWType, "ComboHWType")
        Me.ComboHWType.Name = "ComboHWType"
        '
        'TreeHWType
        '
        Appearance14.BackColor = System.Drawing.Color.LightBlue
        Appearance14.BackColorDisabled = System.Drawing.Color.LightBlue
        Me.TreeHWType.ColumnSettings.ActiveCellAppearance = Appearance14
        Me.TreeHWType.ColumnSettings.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeColumnSet3.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeColumnSet3.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn10.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn10.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn10.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn10.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.VisibleNodes
        UltraTreeNodeColumn10.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        UltraTreeNodeColumn10.Key = "TypeSource"
        UltraTreeNodeColumn10.LayoutInfo.OriginX = 0
        UltraTreeNodeColumn10.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn10.LayoutInfo.PreferredCellSize = New System.Drawing.Size(139, 22)
        UltraTreeNodeColumn10.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(139, 26)
        UltraTreeNodeColumn10.LayoutInfo.SpanX = 3
        UltraTreeNodeColumn10.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn10, "UltraTreeNodeColumn12")
        UltraTreeNodeColumn11.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn11.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn11.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn11.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.VisibleNodes
        UltraTreeNodeColumn11.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance20.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn11.CellAppearance = Appearance20
        Appearance21.BackColor = System.Drawing.Color.DodgerBlue
        UltraTreeNodeColumn11.HeaderAppearance = Appearance21
        UltraTreeNodeColumn11.Key = "Element"
        UltraTreeNodeColumn11.LayoutInfo.OriginX = 3
        UltraTreeNodeColumn11.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn11.LayoutInfo.PreferredCellSize = New System.Drawing.Size(201, 22)
        UltraTreeNodeColumn11.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(201, 0)
        UltraTreeNodeColumn11.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn11.LayoutInfo.SpanY = 2
        UltraTreeNodeColumn11.SortType = Infragistics.Win.UltraWinTree.SortType.Ascending
        resources.ApplyResources(UltraTreeNodeColumn11, "UltraTreeNodeColumn13")
        UltraTreeNodeColumn13.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn13.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn13.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn13.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None
        UltraTreeNodeColumn13.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        UltraTreeNodeColumn13.Key = "PreviewSource"
        UltraTreeNodeColumn13.LayoutInfo.OriginX = 5
        UltraTreeNodeColumn13.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn13.LayoutInfo.PreferredCellSize = New System.Drawing.Size(28, 22)
        UltraTreeNodeColumn13.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(28, 0)
        UltraTreeNodeColumn13.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn13.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn13, "UltraTreeNodeColumn14")
        UltraTreeNodeColumn15.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn15.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn15.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn15.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodes
        UltraTreeNodeColumn15.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance28.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn15.CellAppearance = Appearance28
        Appearance29.BackColor = System.Drawing.Color.Silver
        UltraTreeNodeColumn15.HeaderAppearance = Appearance29
        UltraTreeNodeColumn15.Key = "Num"
        UltraTreeNodeColumn15.LayoutInfo.OriginX = 7
        UltraTreeNodeColumn15.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn15.LayoutInfo.PreferredCellSize = New System.Drawing.Size(46, 22)
        UltraTreeNodeColumn15.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(46, 0)
        UltraTreeNodeColumn15.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn15.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn15, "UltraTreeNodeColumn15")
        UltraTreeNodeColumn16.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full
        UltraTreeNodeColumn16.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn16.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn16.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodes
        UltraTreeNodeColumn16.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance30.BackColor = System.Drawing.Color.WhiteSmoke
        UltraTreeNodeColumn16.CellAppearance = Appearance30
        Appearance31.BackColor = System.Drawing.Color.Silver
        UltraTreeNodeColumn16.HeaderAppearance = Appearance31
        UltraTreeNodeColumn16.Key = "Parent"
        UltraTreeNodeColumn16.LayoutInfo.OriginX = 9
        UltraTreeNodeColumn16.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn16.LayoutInfo.PreferredCellSize = New System.Drawing.Size(212, 22)
        UltraTreeNodeColumn16.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(212, 0)
        UltraTreeNodeColumn16.LayoutInfo.SpanX = 2
        UltraTreeNodeColumn16.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn16, "UltraTreeNodeColumn16")
        UltraTreeNodeColumn17.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled
        UltraTreeNodeColumn17.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
        UltraTreeNodeColumn17.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNodeColumn17.ButtonDisplayStyle = Infragistics.Win.UltraWinTree.ButtonDisplayStyle.Default
        Appearance32.BackColor = System.Drawing.Color.LimeGreen
        UltraTreeNodeColumn17.HeaderAppearance = Appearance32
        UltraTreeNodeColumn17.Key = "TypeNew"
        UltraTreeNodeColumn17.LayoutInfo.OriginX = 11
        UltraTreeNodeColumn17.LayoutInfo.OriginY = 0
        UltraTreeNodeColumn17.LayoutInfo.PreferredCellSize = New System.Drawing.Size(148, 22)
        UltraTreeNodeColumn17.LayoutInfo.PreferredLabelSize = New System.Drawing.Size(148, 26)
        UltraTreeNodeColumn17.LayoutInfo.SpanX = 3
        UltraTreeNodeColumn17.LayoutInfo.SpanY = 2
        resources.ApplyResources(UltraTreeNodeColumn17, "UltraTreeNodeColumn17")
        UltraTreeColumnSet3.Columns.Add(UltraTreeNodeColumn10)
        UltraTreeColumnSet3.Columns.Add(UltraTreeNodeColumn11)
        UltraTreeColumnSet3.Columns.Add(UltraTreeNodeColumn13)
        UltraTreeColumnSet3.Columns.Add(UltraTreeNodeColumn15)
        UltraTreeColumnSet3.Columns.Add(UltraTreeNodeColumn16)
        UltraTreeColumnSet3.Columns.Add(UltraTreeNodeColumn17)
        UltraTreeColumnSet3.Key = "Material"
        Me.TreeHWType.ColumnSettings.ColumnSets.Add(UltraTreeColumnSet3)
        resources.ApplyResources(Me.TreeHWType, "TreeHWType")
        Me.TreeHWType.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreeHWType.Indent = 20
        Me.TreeHWType.Name = "TreeHWType"
        Me.TreeHWType.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Me.TreeHWType.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.None
        resources.ApplyResources(UltraTreeNode4, "UltraTreeNode4")
        UltraTreeNode4.ForceApplyResources = ""
        UltraTreeNode3.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode4})
        Override6.ShowColumns = Infragistics.Win.DefaultableBoolean.[False]
        UltraTreeNode3.Override = Override6
        resources.ApplyResources(UltraTreeNode3, "UltraTreeNode3")
        UltraTreeNode3.ForceApplyResources = ""
        Me.TreeHWType.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode3})
        Override7.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.EditCell
        Override7.ColumnSetIndex = 0
        Me.TreeHWType.Override = Override7
        ScrollBarLook3.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.Office2007
        Me.TreeHWType.ScrollBarLook = ScrollBarLook3
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tsProgressBar
        '
        resources.ApplyResources(Me.tsProgressBar, "tsProgressBar")
        Me.tsProgressBar.Name = "tsProgressBar"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = Global.SollaTra.My.Resources.Resources.info_16
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'UltraTabMain
        '
        resources.ApplyResources(Me.UltraTabMain, "UltraTabMain")
        Me.UltraTabMain.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabMain.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabMain.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabMain.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabMain.Name = "UltraTabMain"
        Me.UltraTabMain.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        UltraTab3.TabPage = Me.UltraTabPageControl3
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        Me.UltraTabMain.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab2, UltraTab3, UltraTab1})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'dlgHWReplacement
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraTabMain)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tsProgressBar)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWReplacement"
        CType(Me.TreeLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToggleReload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.txtNewElement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeHWComp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.TreeHWReload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.TreeHWType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
