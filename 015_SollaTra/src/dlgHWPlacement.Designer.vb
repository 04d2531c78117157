Partial Class dlgHWPlacement
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHWPlacement))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLblMaxX = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblMaxY = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeHW = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelHW = New System.Windows.Forms.Panel()
        Me.ToggleMirror = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.ComboApplyTo = New System.Windows.Forms.ComboBox()
        Me.PanelPlacement = New System.Windows.Forms.Panel()
        Me.ComboHWType = New System.Windows.Forms.ComboBox()
        Me.BtnRemoveConf = New System.Windows.Forms.Button()
        Me.BtnNewConf = New System.Windows.Forms.Button()
        Me.TabConfigs = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ToggleAddToBOM = New System.Windows.Forms.CheckBox()
        Me.GroupPlacement = New System.Windows.Forms.GroupBox()
        Me.txtOffsetCnt = New System.Windows.Forms.TextBox()
        Me.lblOffsetCnt = New System.Windows.Forms.Label()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtConfZ = New System.Windows.Forms.TextBox()
        Me.BtnAddNewUserList = New System.Windows.Forms.Button()
        Me.btnIsMirrored = New System.Windows.Forms.Button()
        Me.BtnOpenSettingList = New System.Windows.Forms.Button()
        Me.BtnAddNewSetting = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblOptimize = New System.Windows.Forms.Label()
        Me.txtCalcN = New System.Windows.Forms.TextBox()
        Me.txtLibrary = New System.Windows.Forms.TextBox()
        Me.txtCalcD1 = New System.Windows.Forms.TextBox()
        Me.txtCalcD0 = New System.Windows.Forms.TextBox()
        Me.txtStep = New System.Windows.Forms.TextBox()
        Me.btnOpenHWList = New System.Windows.Forms.Button()
        Me.ToggleOptimize = New System.Windows.Forms.CheckBox()
        Me.txtN = New System.Windows.Forms.TextBox()
        Me.txtD1 = New System.Windows.Forms.TextBox()
        Me.txtD0 = New System.Windows.Forms.TextBox()
        Me.ComboStep = New System.Windows.Forms.ComboBox()
        Me.ComboMode = New System.Windows.Forms.ComboBox()
        Me.btnRotZ = New System.Windows.Forms.Button()
        Me.btnRotY = New System.Windows.Forms.Button()
        Me.btnRotX = New System.Windows.Forms.Button()
        Me.btnBrowseComponent = New System.Windows.Forms.Button()
        Me.lblN = New System.Windows.Forms.Label()
        Me.txtHWName = New System.Windows.Forms.TextBox()
        Me.lblD1 = New System.Windows.Forms.Label()
        Me.lblP = New System.Windows.Forms.Label()
        Me.lblElements = New System.Windows.Forms.Label()
        Me.lblD0 = New System.Windows.Forms.Label()
        Me.lblEndDist = New System.Windows.Forms.Label()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.lblStartDist = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupOriginEdge = New System.Windows.Forms.GroupBox()
        Me.btnSwitchToFace = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtOffset = New System.Windows.Forms.TextBox()
        Me.ComboFace = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToggleOppositeSide = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.ToggleDrill = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.TogglePreview = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.GroupSelectConfig = New System.Windows.Forms.GroupBox()
        Me.btnAddNewConfig = New System.Windows.Forms.Button()
        Me.btnDeleteConfiguration = New System.Windows.Forms.Button()
        Me.ComboConfig = New System.Windows.Forms.ComboBox()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.PanelParam = New System.Windows.Forms.Panel()
        Me.ToggleParams = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupParameters = New System.Windows.Forms.GroupBox()
        Me.txtParamZ = New System.Windows.Forms.TextBox()
        Me.txtParamY = New System.Windows.Forms.TextBox()
        Me.TxtParamX = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupOriginVertex = New System.Windows.Forms.GroupBox()
        Me.txtZ = New System.Windows.Forms.TextBox()
        Me.OptDirectionY = New System.Windows.Forms.RadioButton()
        Me.OptDirectionX = New System.Windows.Forms.RadioButton()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.ComboVertex = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.GroupConfig = New System.Windows.Forms.GroupBox()
        Me.ToggleSinglePlacement = New System.Windows.Forms.CheckBox()
        Me.btnLoadConfig = New System.Windows.Forms.Button()
        Me.btnSaveAsConfig = New System.Windows.Forms.Button()
        Me.GridConfig = New System.Windows.Forms.DataGridView()
        Me.GroupSaveConfig = New System.Windows.Forms.GroupBox()
        Me.ComboLoadConfig = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnOKSave = New System.Windows.Forms.Button()
        Me.btnCancelSave = New System.Windows.Forms.Button()
        Me.txtNewConfigName = New System.Windows.Forms.TextBox()
        Me.txtConfigName = New System.Windows.Forms.TextBox()
        Me.btnSaveConfig = New System.Windows.Forms.Button()
        Me.btnRemoveRecord = New System.Windows.Forms.Button()
        Me.btnAddNewRecord = New System.Windows.Forms.Button()
        Me.BtnCloseConfig = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRot = New System.Windows.Forms.Button()
        Me.btnSelectHW = New System.Windows.Forms.Button()
        Me.ComboTh = New System.Windows.Forms.ComboBox()
        Me.ComboLen = New System.Windows.Forms.ComboBox()
        Me.ComboCMode = New System.Windows.Forms.ComboBox()
        Me.ComboCStep = New System.Windows.Forms.ComboBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.StatusStrip.SuspendLayout()
        CType(Me.TreeHW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelHW.SuspendLayout()
        CType(Me.ToggleMirror, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPlacement.SuspendLayout()
        Me.TabConfigs.SuspendLayout()
        Me.GroupPlacement.SuspendLayout()
        Me.GroupOriginEdge.SuspendLayout()
        CType(Me.ToggleOppositeSide, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToggleDrill, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TogglePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupSelectConfig.SuspendLayout()
        Me.PanelParam.SuspendLayout()
        Me.GroupParameters.SuspendLayout()
        Me.GroupOriginVertex.SuspendLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupConfig.SuspendLayout()
        CType(Me.GridConfig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupSaveConfig.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.ErrorProvider.SetError(Me.StatusStrip, resources.GetString("StatusStrip.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.StatusStrip, CType(resources.GetObject("StatusStrip.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.StatusStrip, CType(resources.GetObject("StatusStrip.IconPadding"), Integer))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblMaxX, Me.tsLblMaxY, Me.LblStatus})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'tsLblMaxX
        '
        resources.ApplyResources(Me.tsLblMaxX, "tsLblMaxX")
        Me.tsLblMaxX.Name = "tsLblMaxX"
        '
        'tsLblMaxY
        '
        resources.ApplyResources(Me.tsLblMaxY, "tsLblMaxY")
        Me.tsLblMaxY.Name = "tsLblMaxY"
        '
        'LblStatus
        '
        resources.ApplyResources(Me.LblStatus, "LblStatus")
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Spring = True
        '
        'TreeHW
        '
        resources.ApplyResources(Me.TreeHW, "TreeHW")
        Me.ErrorProvider.SetError(Me.TreeHW, resources.GetString("TreeHW.Error"))
        Me.TreeHW.HideSelection = False
        Me.ErrorProvider.SetIconAlignment(Me.TreeHW, CType(resources.GetObject("TreeHW.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.TreeHW, CType(resources.GetObject("TreeHW.IconPadding"), Integer))
        Me.TreeHW.ImageList = Me.ImageListTree
        Me.TreeHW.Name = "TreeHW"
        Me.ToolTip.SetToolTip(Me.TreeHW, resources.GetString("TreeHW.ToolTip"))
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelHW
        '
        resources.ApplyResources(Me.PanelHW, "PanelHW")
        Me.PanelHW.Controls.Add(Me.ToggleMirror)
        Me.PanelHW.Controls.Add(Me.ComboApplyTo)
        Me.PanelHW.Controls.Add(Me.PanelPlacement)
        Me.PanelHW.Controls.Add(Me.GroupOriginEdge)
        Me.PanelHW.Controls.Add(Me.ToggleOppositeSide)
        Me.PanelHW.Controls.Add(Me.ToggleDrill)
        Me.PanelHW.Controls.Add(Me.TogglePreview)
        Me.PanelHW.Controls.Add(Me.GroupSelectConfig)
        Me.PanelHW.Controls.Add(Me.btnInfo)
        Me.PanelHW.Controls.Add(Me.PanelParam)
        Me.PanelHW.Controls.Add(Me.btnApply)
        Me.PanelHW.Controls.Add(Me.GroupParameters)
        Me.PanelHW.Controls.Add(Me.btnOk)
        Me.PanelHW.Controls.Add(Me.btnCancel)
        Me.PanelHW.Controls.Add(Me.GroupOriginVertex)
        Me.PanelHW.Controls.Add(Me.PicPreview)
        Me.ErrorProvider.SetError(Me.PanelHW, resources.GetString("PanelHW.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.PanelHW, CType(resources.GetObject("PanelHW.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.PanelHW, CType(resources.GetObject("PanelHW.IconPadding"), Integer))
        Me.PanelHW.Name = "PanelHW"
        Me.ToolTip.SetToolTip(Me.PanelHW, resources.GetString("PanelHW.ToolTip"))
        '
        'ToggleMirror
        '
        resources.ApplyResources(Me.ToggleMirror, "ToggleMirror")
        Appearance1.Image = My.Resources.Resources.MirrorOff
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.ToggleMirror.Appearance = Appearance1
        Me.ToggleMirror.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Appearance2.Image = My.Resources.Resources.MirrorON
        resources.ApplyResources(Appearance2, "Appearance2")
        Me.ToggleMirror.CheckedAppearance = Appearance2
        Me.ErrorProvider.SetError(Me.ToggleMirror, resources.GetString("ToggleMirror.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleMirror, CType(resources.GetObject("ToggleMirror.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleMirror, CType(resources.GetObject("ToggleMirror.IconPadding"), Integer))
        Me.ToggleMirror.Name = "ToggleMirror"
        Me.ToggleMirror.Style = Infragistics.Win.EditCheckStyle.Button
        Me.ToolTip.SetToolTip(Me.ToggleMirror, resources.GetString("ToggleMirror.ToolTip"))
        '
        'ComboApplyTo
        '
        resources.ApplyResources(Me.ComboApplyTo, "ComboApplyTo")
        Me.ComboApplyTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboApplyTo.DropDownWidth = 200
        Me.ErrorProvider.SetError(Me.ComboApplyTo, resources.GetString("ComboApplyTo.Error"))
        Me.ComboApplyTo.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboApplyTo, CType(resources.GetObject("ComboApplyTo.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboApplyTo, CType(resources.GetObject("ComboApplyTo.IconPadding"), Integer))
        Me.ComboApplyTo.Items.AddRange(New Object() {resources.GetString("ComboApplyTo.Items"), resources.GetString("ComboApplyTo.Items1"), resources.GetString("ComboApplyTo.Items2"), resources.GetString("ComboApplyTo.Items3"), resources.GetString("ComboApplyTo.Items4")})
        Me.ComboApplyTo.Name = "ComboApplyTo"
        Me.ToolTip.SetToolTip(Me.ComboApplyTo, resources.GetString("ComboApplyTo.ToolTip"))
        '
        'PanelPlacement
        '
        resources.ApplyResources(Me.PanelPlacement, "PanelPlacement")
        Me.PanelPlacement.Controls.Add(Me.ComboHWType)
        Me.PanelPlacement.Controls.Add(Me.BtnRemoveConf)
        Me.PanelPlacement.Controls.Add(Me.BtnNewConf)
        Me.PanelPlacement.Controls.Add(Me.TabConfigs)
        Me.PanelPlacement.Controls.Add(Me.ToggleAddToBOM)
        Me.PanelPlacement.Controls.Add(Me.GroupPlacement)
        Me.ErrorProvider.SetError(Me.PanelPlacement, resources.GetString("PanelPlacement.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.PanelPlacement, CType(resources.GetObject("PanelPlacement.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.PanelPlacement, CType(resources.GetObject("PanelPlacement.IconPadding"), Integer))
        Me.PanelPlacement.Name = "PanelPlacement"
        Me.ToolTip.SetToolTip(Me.PanelPlacement, resources.GetString("PanelPlacement.ToolTip"))
        '
        'ComboHWType
        '
        resources.ApplyResources(Me.ComboHWType, "ComboHWType")
        Me.ComboHWType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboHWType, resources.GetString("ComboHWType.Error"))
        Me.ComboHWType.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboHWType, CType(resources.GetObject("ComboHWType.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboHWType, CType(resources.GetObject("ComboHWType.IconPadding"), Integer))
        Me.ComboHWType.Name = "ComboHWType"
        Me.ToolTip.SetToolTip(Me.ComboHWType, resources.GetString("ComboHWType.ToolTip"))
        '
        'BtnRemoveConf
        '
        resources.ApplyResources(Me.BtnRemoveConf, "BtnRemoveConf")
        Me.ErrorProvider.SetError(Me.BtnRemoveConf, resources.GetString("BtnRemoveConf.Error"))
        Me.BtnRemoveConf.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnRemoveConf, CType(resources.GetObject("BtnRemoveConf.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.BtnRemoveConf, CType(resources.GetObject("BtnRemoveConf.IconPadding"), Integer))
        Me.BtnRemoveConf.Image = My.Resources.Resources.row_del
        Me.BtnRemoveConf.Name = "BtnRemoveConf"
        Me.BtnRemoveConf.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnRemoveConf, resources.GetString("BtnRemoveConf.ToolTip"))
        Me.BtnRemoveConf.UseVisualStyleBackColor = True
        '
        'BtnNewConf
        '
        resources.ApplyResources(Me.BtnNewConf, "BtnNewConf")
        Me.ErrorProvider.SetError(Me.BtnNewConf, resources.GetString("BtnNewConf.Error"))
        Me.BtnNewConf.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnNewConf, CType(resources.GetObject("BtnNewConf.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.BtnNewConf, CType(resources.GetObject("BtnNewConf.IconPadding"), Integer))
        Me.BtnNewConf.Image = My.Resources.Resources.row_add
        Me.BtnNewConf.Name = "BtnNewConf"
        Me.BtnNewConf.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnNewConf, resources.GetString("BtnNewConf.ToolTip"))
        Me.BtnNewConf.UseVisualStyleBackColor = True
        '
        'TabConfigs
        '
        resources.ApplyResources(Me.TabConfigs, "TabConfigs")
        Me.TabConfigs.Controls.Add(Me.TabPage1)
        Me.ErrorProvider.SetError(Me.TabConfigs, resources.GetString("TabConfigs.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.TabConfigs, CType(resources.GetObject("TabConfigs.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.TabConfigs, CType(resources.GetObject("TabConfigs.IconPadding"), Integer))
        Me.TabConfigs.Name = "TabConfigs"
        Me.TabConfigs.SelectedIndex = 0
        Me.TabConfigs.TabStop = False
        Me.ToolTip.SetToolTip(Me.TabConfigs, resources.GetString("TabConfigs.ToolTip"))
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        ' No error icon on the tab page: under Mono the icon's window would have to sit in the TabControl.
        Me.TabPage1.Name = "TabPage1"
        Me.ToolTip.SetToolTip(Me.TabPage1, resources.GetString("TabPage1.ToolTip"))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ToggleAddToBOM
        '
        resources.ApplyResources(Me.ToggleAddToBOM, "ToggleAddToBOM")
        Me.ErrorProvider.SetError(Me.ToggleAddToBOM, resources.GetString("ToggleAddToBOM.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleAddToBOM, CType(resources.GetObject("ToggleAddToBOM.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleAddToBOM, CType(resources.GetObject("ToggleAddToBOM.IconPadding"), Integer))
        Me.ToggleAddToBOM.Name = "ToggleAddToBOM"
        Me.ToolTip.SetToolTip(Me.ToggleAddToBOM, resources.GetString("ToggleAddToBOM.ToolTip"))
        Me.ToggleAddToBOM.UseVisualStyleBackColor = True
        '
        'GroupPlacement
        '
        resources.ApplyResources(Me.GroupPlacement, "GroupPlacement")
        Me.GroupPlacement.Controls.Add(Me.txtOffsetCnt)
        Me.GroupPlacement.Controls.Add(Me.lblOffsetCnt)
        Me.GroupPlacement.Controls.Add(Me.btnPreview)
        Me.GroupPlacement.Controls.Add(Me.Label10)
        Me.GroupPlacement.Controls.Add(Me.txtConfZ)
        Me.GroupPlacement.Controls.Add(Me.BtnAddNewUserList)
        Me.GroupPlacement.Controls.Add(Me.btnIsMirrored)
        Me.GroupPlacement.Controls.Add(Me.BtnOpenSettingList)
        Me.GroupPlacement.Controls.Add(Me.BtnAddNewSetting)
        Me.GroupPlacement.Controls.Add(Me.Label7)
        Me.GroupPlacement.Controls.Add(Me.lblOptimize)
        Me.GroupPlacement.Controls.Add(Me.txtCalcN)
        Me.GroupPlacement.Controls.Add(Me.txtLibrary)
        Me.GroupPlacement.Controls.Add(Me.txtCalcD1)
        Me.GroupPlacement.Controls.Add(Me.txtCalcD0)
        Me.GroupPlacement.Controls.Add(Me.txtStep)
        Me.GroupPlacement.Controls.Add(Me.btnOpenHWList)
        Me.GroupPlacement.Controls.Add(Me.ToggleOptimize)
        Me.GroupPlacement.Controls.Add(Me.txtN)
        Me.GroupPlacement.Controls.Add(Me.txtD1)
        Me.GroupPlacement.Controls.Add(Me.txtD0)
        Me.GroupPlacement.Controls.Add(Me.ComboStep)
        Me.GroupPlacement.Controls.Add(Me.ComboMode)
        Me.GroupPlacement.Controls.Add(Me.btnRotZ)
        Me.GroupPlacement.Controls.Add(Me.btnRotY)
        Me.GroupPlacement.Controls.Add(Me.btnRotX)
        Me.GroupPlacement.Controls.Add(Me.btnBrowseComponent)
        Me.GroupPlacement.Controls.Add(Me.lblN)
        Me.GroupPlacement.Controls.Add(Me.txtHWName)
        Me.GroupPlacement.Controls.Add(Me.lblD1)
        Me.GroupPlacement.Controls.Add(Me.lblP)
        Me.GroupPlacement.Controls.Add(Me.lblElements)
        Me.GroupPlacement.Controls.Add(Me.lblD0)
        Me.GroupPlacement.Controls.Add(Me.lblEndDist)
        Me.GroupPlacement.Controls.Add(Me.lblStep)
        Me.GroupPlacement.Controls.Add(Me.lblStartDist)
        Me.GroupPlacement.Controls.Add(Me.Label5)
        Me.GroupPlacement.Controls.Add(Me.Label4)
        Me.GroupPlacement.Controls.Add(Me.Label3)
        Me.ErrorProvider.SetError(Me.GroupPlacement, resources.GetString("GroupPlacement.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupPlacement, CType(resources.GetObject("GroupPlacement.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupPlacement, CType(resources.GetObject("GroupPlacement.IconPadding"), Integer))
        Me.GroupPlacement.Name = "GroupPlacement"
        Me.GroupPlacement.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupPlacement, resources.GetString("GroupPlacement.ToolTip"))
        '
        'txtOffsetCnt
        '
        resources.ApplyResources(Me.txtOffsetCnt, "txtOffsetCnt")
        Me.ErrorProvider.SetError(Me.txtOffsetCnt, resources.GetString("txtOffsetCnt.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtOffsetCnt, CType(resources.GetObject("txtOffsetCnt.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtOffsetCnt, CType(resources.GetObject("txtOffsetCnt.IconPadding"), Integer))
        Me.txtOffsetCnt.Name = "txtOffsetCnt"
        Me.ToolTip.SetToolTip(Me.txtOffsetCnt, resources.GetString("txtOffsetCnt.ToolTip"))
        '
        'lblOffsetCnt
        '
        resources.ApplyResources(Me.lblOffsetCnt, "lblOffsetCnt")
        Me.ErrorProvider.SetError(Me.lblOffsetCnt, resources.GetString("lblOffsetCnt.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblOffsetCnt, CType(resources.GetObject("lblOffsetCnt.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblOffsetCnt, CType(resources.GetObject("lblOffsetCnt.IconPadding"), Integer))
        Me.lblOffsetCnt.Name = "lblOffsetCnt"
        Me.ToolTip.SetToolTip(Me.lblOffsetCnt, resources.GetString("lblOffsetCnt.ToolTip"))
        '
        'btnPreview
        '
        resources.ApplyResources(Me.btnPreview, "btnPreview")
        Me.ErrorProvider.SetError(Me.btnPreview, resources.GetString("btnPreview.Error"))
        Me.btnPreview.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnPreview, CType(resources.GetObject("btnPreview.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnPreview, CType(resources.GetObject("btnPreview.IconPadding"), Integer))
        Me.btnPreview.Image = My.Resources.Resources.config_info
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnPreview, resources.GetString("btnPreview.ToolTip"))
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.ErrorProvider.SetError(Me.Label10, resources.GetString("Label10.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label10, CType(resources.GetObject("Label10.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label10, CType(resources.GetObject("Label10.IconPadding"), Integer))
        Me.Label10.Name = "Label10"
        Me.ToolTip.SetToolTip(Me.Label10, resources.GetString("Label10.ToolTip"))
        '
        'txtConfZ
        '
        resources.ApplyResources(Me.txtConfZ, "txtConfZ")
        Me.txtConfZ.BackColor = System.Drawing.Color.LightBlue
        Me.ErrorProvider.SetError(Me.txtConfZ, resources.GetString("txtConfZ.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtConfZ, CType(resources.GetObject("txtConfZ.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtConfZ, CType(resources.GetObject("txtConfZ.IconPadding"), Integer))
        Me.txtConfZ.Name = "txtConfZ"
        Me.ToolTip.SetToolTip(Me.txtConfZ, resources.GetString("txtConfZ.ToolTip"))
        '
        'BtnAddNewUserList
        '
        resources.ApplyResources(Me.BtnAddNewUserList, "BtnAddNewUserList")
        Me.ErrorProvider.SetError(Me.BtnAddNewUserList, resources.GetString("BtnAddNewUserList.Error"))
        Me.BtnAddNewUserList.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnAddNewUserList, CType(resources.GetObject("BtnAddNewUserList.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.BtnAddNewUserList, CType(resources.GetObject("BtnAddNewUserList.IconPadding"), Integer))
        Me.BtnAddNewUserList.Image = My.Resources.Resources.config_add
        Me.BtnAddNewUserList.Name = "BtnAddNewUserList"
        Me.BtnAddNewUserList.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnAddNewUserList, resources.GetString("BtnAddNewUserList.ToolTip"))
        Me.BtnAddNewUserList.UseVisualStyleBackColor = True
        '
        'btnIsMirrored
        '
        resources.ApplyResources(Me.btnIsMirrored, "btnIsMirrored")
        Me.ErrorProvider.SetError(Me.btnIsMirrored, resources.GetString("btnIsMirrored.Error"))
        Me.btnIsMirrored.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnIsMirrored, CType(resources.GetObject("btnIsMirrored.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnIsMirrored, CType(resources.GetObject("btnIsMirrored.IconPadding"), Integer))
        Me.btnIsMirrored.Image = My.Resources.Resources.Mirror
        Me.btnIsMirrored.Name = "btnIsMirrored"
        Me.btnIsMirrored.TabStop = False
        Me.btnIsMirrored.Tag = "0"
        Me.ToolTip.SetToolTip(Me.btnIsMirrored, resources.GetString("btnIsMirrored.ToolTip"))
        Me.btnIsMirrored.UseVisualStyleBackColor = True
        '
        'BtnOpenSettingList
        '
        resources.ApplyResources(Me.BtnOpenSettingList, "BtnOpenSettingList")
        Me.ErrorProvider.SetError(Me.BtnOpenSettingList, resources.GetString("BtnOpenSettingList.Error"))
        Me.BtnOpenSettingList.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnOpenSettingList, CType(resources.GetObject("BtnOpenSettingList.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.BtnOpenSettingList, CType(resources.GetObject("BtnOpenSettingList.IconPadding"), Integer))
        Me.BtnOpenSettingList.Image = My.Resources.Resources.Hardware_book
        Me.BtnOpenSettingList.Name = "BtnOpenSettingList"
        Me.BtnOpenSettingList.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnOpenSettingList, resources.GetString("BtnOpenSettingList.ToolTip"))
        Me.BtnOpenSettingList.UseVisualStyleBackColor = True
        '
        'BtnAddNewSetting
        '
        resources.ApplyResources(Me.BtnAddNewSetting, "BtnAddNewSetting")
        Me.ErrorProvider.SetError(Me.BtnAddNewSetting, resources.GetString("BtnAddNewSetting.Error"))
        Me.BtnAddNewSetting.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnAddNewSetting, CType(resources.GetObject("BtnAddNewSetting.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.BtnAddNewSetting, CType(resources.GetObject("BtnAddNewSetting.IconPadding"), Integer))
        Me.BtnAddNewSetting.Image = My.Resources.Resources.config_add
        Me.BtnAddNewSetting.Name = "BtnAddNewSetting"
        Me.BtnAddNewSetting.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnAddNewSetting, resources.GetString("BtnAddNewSetting.ToolTip"))
        Me.BtnAddNewSetting.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.ErrorProvider.SetError(Me.Label7, resources.GetString("Label7.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label7, CType(resources.GetObject("Label7.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label7, CType(resources.GetObject("Label7.IconPadding"), Integer))
        Me.Label7.Name = "Label7"
        Me.ToolTip.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'lblOptimize
        '
        resources.ApplyResources(Me.lblOptimize, "lblOptimize")
        Me.ErrorProvider.SetError(Me.lblOptimize, resources.GetString("lblOptimize.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblOptimize, CType(resources.GetObject("lblOptimize.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblOptimize, CType(resources.GetObject("lblOptimize.IconPadding"), Integer))
        Me.lblOptimize.Name = "lblOptimize"
        Me.ToolTip.SetToolTip(Me.lblOptimize, resources.GetString("lblOptimize.ToolTip"))
        '
        'txtCalcN
        '
        resources.ApplyResources(Me.txtCalcN, "txtCalcN")
        Me.ErrorProvider.SetError(Me.txtCalcN, resources.GetString("txtCalcN.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtCalcN, CType(resources.GetObject("txtCalcN.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtCalcN, CType(resources.GetObject("txtCalcN.IconPadding"), Integer))
        Me.txtCalcN.Name = "txtCalcN"
        Me.txtCalcN.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtCalcN, resources.GetString("txtCalcN.ToolTip"))
        '
        'txtLibrary
        '
        resources.ApplyResources(Me.txtLibrary, "txtLibrary")
        Me.ErrorProvider.SetError(Me.txtLibrary, resources.GetString("txtLibrary.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtLibrary, CType(resources.GetObject("txtLibrary.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtLibrary, CType(resources.GetObject("txtLibrary.IconPadding"), Integer))
        Me.txtLibrary.Name = "txtLibrary"
        Me.txtLibrary.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtLibrary, resources.GetString("txtLibrary.ToolTip"))
        '
        'txtCalcD1
        '
        resources.ApplyResources(Me.txtCalcD1, "txtCalcD1")
        Me.ErrorProvider.SetError(Me.txtCalcD1, resources.GetString("txtCalcD1.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtCalcD1, CType(resources.GetObject("txtCalcD1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtCalcD1, CType(resources.GetObject("txtCalcD1.IconPadding"), Integer))
        Me.txtCalcD1.Name = "txtCalcD1"
        Me.txtCalcD1.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtCalcD1, resources.GetString("txtCalcD1.ToolTip"))
        '
        'txtCalcD0
        '
        resources.ApplyResources(Me.txtCalcD0, "txtCalcD0")
        Me.ErrorProvider.SetError(Me.txtCalcD0, resources.GetString("txtCalcD0.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtCalcD0, CType(resources.GetObject("txtCalcD0.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtCalcD0, CType(resources.GetObject("txtCalcD0.IconPadding"), Integer))
        Me.txtCalcD0.Name = "txtCalcD0"
        Me.txtCalcD0.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtCalcD0, resources.GetString("txtCalcD0.ToolTip"))
        '
        'txtStep
        '
        resources.ApplyResources(Me.txtStep, "txtStep")
        Me.ErrorProvider.SetError(Me.txtStep, resources.GetString("txtStep.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtStep, CType(resources.GetObject("txtStep.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtStep, CType(resources.GetObject("txtStep.IconPadding"), Integer))
        Me.txtStep.Name = "txtStep"
        Me.txtStep.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtStep, resources.GetString("txtStep.ToolTip"))
        '
        'btnOpenHWList
        '
        resources.ApplyResources(Me.btnOpenHWList, "btnOpenHWList")
        Me.ErrorProvider.SetError(Me.btnOpenHWList, resources.GetString("btnOpenHWList.Error"))
        Me.btnOpenHWList.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnOpenHWList, CType(resources.GetObject("btnOpenHWList.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnOpenHWList, CType(resources.GetObject("btnOpenHWList.IconPadding"), Integer))
        Me.btnOpenHWList.Image = My.Resources.Resources.Hardware_book
        Me.btnOpenHWList.Name = "btnOpenHWList"
        Me.btnOpenHWList.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOpenHWList, resources.GetString("btnOpenHWList.ToolTip"))
        Me.btnOpenHWList.UseVisualStyleBackColor = True
        '
        'ToggleOptimize
        '
        resources.ApplyResources(Me.ToggleOptimize, "ToggleOptimize")
        Me.ErrorProvider.SetError(Me.ToggleOptimize, resources.GetString("ToggleOptimize.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleOptimize, CType(resources.GetObject("ToggleOptimize.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleOptimize, CType(resources.GetObject("ToggleOptimize.IconPadding"), Integer))
        Me.ToggleOptimize.Name = "ToggleOptimize"
        Me.ToolTip.SetToolTip(Me.ToggleOptimize, resources.GetString("ToggleOptimize.ToolTip"))
        Me.ToggleOptimize.UseVisualStyleBackColor = True
        '
        'txtN
        '
        resources.ApplyResources(Me.txtN, "txtN")
        Me.ErrorProvider.SetError(Me.txtN, resources.GetString("txtN.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtN, CType(resources.GetObject("txtN.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtN, CType(resources.GetObject("txtN.IconPadding"), Integer))
        Me.txtN.Name = "txtN"
        Me.ToolTip.SetToolTip(Me.txtN, resources.GetString("txtN.ToolTip"))
        '
        'txtD1
        '
        resources.ApplyResources(Me.txtD1, "txtD1")
        Me.ErrorProvider.SetError(Me.txtD1, resources.GetString("txtD1.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtD1, CType(resources.GetObject("txtD1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtD1, CType(resources.GetObject("txtD1.IconPadding"), Integer))
        Me.txtD1.Name = "txtD1"
        Me.ToolTip.SetToolTip(Me.txtD1, resources.GetString("txtD1.ToolTip"))
        '
        'txtD0
        '
        resources.ApplyResources(Me.txtD0, "txtD0")
        Me.ErrorProvider.SetError(Me.txtD0, resources.GetString("txtD0.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtD0, CType(resources.GetObject("txtD0.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtD0, CType(resources.GetObject("txtD0.IconPadding"), Integer))
        Me.txtD0.Name = "txtD0"
        Me.ToolTip.SetToolTip(Me.txtD0, resources.GetString("txtD0.ToolTip"))
        '
        'ComboStep
        '
        resources.ApplyResources(Me.ComboStep, "ComboStep")
        Me.ErrorProvider.SetError(Me.ComboStep, resources.GetString("ComboStep.Error"))
        Me.ComboStep.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboStep, CType(resources.GetObject("ComboStep.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboStep, CType(resources.GetObject("ComboStep.IconPadding"), Integer))
        Me.ComboStep.Name = "ComboStep"
        Me.ToolTip.SetToolTip(Me.ComboStep, resources.GetString("ComboStep.ToolTip"))
        '
        'ComboMode
        '
        resources.ApplyResources(Me.ComboMode, "ComboMode")
        Me.ComboMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboMode, resources.GetString("ComboMode.Error"))
        Me.ComboMode.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboMode, CType(resources.GetObject("ComboMode.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboMode, CType(resources.GetObject("ComboMode.IconPadding"), Integer))
        Me.ComboMode.Name = "ComboMode"
        Me.ToolTip.SetToolTip(Me.ComboMode, resources.GetString("ComboMode.ToolTip"))
        '
        'btnRotZ
        '
        resources.ApplyResources(Me.btnRotZ, "btnRotZ")
        Me.ErrorProvider.SetError(Me.btnRotZ, resources.GetString("btnRotZ.Error"))
        Me.btnRotZ.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnRotZ, CType(resources.GetObject("btnRotZ.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnRotZ, CType(resources.GetObject("btnRotZ.IconPadding"), Integer))
        Me.btnRotZ.Image = My.Resources.Resources.rotationY
        Me.btnRotZ.Name = "btnRotZ"
        Me.btnRotZ.TabStop = False
        Me.btnRotZ.Tag = "0"
        Me.ToolTip.SetToolTip(Me.btnRotZ, resources.GetString("btnRotZ.ToolTip"))
        Me.btnRotZ.UseVisualStyleBackColor = True
        '
        'btnRotY
        '
        resources.ApplyResources(Me.btnRotY, "btnRotY")
        Me.ErrorProvider.SetError(Me.btnRotY, resources.GetString("btnRotY.Error"))
        Me.btnRotY.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnRotY, CType(resources.GetObject("btnRotY.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnRotY, CType(resources.GetObject("btnRotY.IconPadding"), Integer))
        Me.btnRotY.Image = My.Resources.Resources.rotationX
        Me.btnRotY.Name = "btnRotY"
        Me.btnRotY.TabStop = False
        Me.btnRotY.Tag = "0"
        Me.ToolTip.SetToolTip(Me.btnRotY, resources.GetString("btnRotY.ToolTip"))
        Me.btnRotY.UseVisualStyleBackColor = True
        '
        'btnRotX
        '
        resources.ApplyResources(Me.btnRotX, "btnRotX")
        Me.ErrorProvider.SetError(Me.btnRotX, resources.GetString("btnRotX.Error"))
        Me.btnRotX.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnRotX, CType(resources.GetObject("btnRotX.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnRotX, CType(resources.GetObject("btnRotX.IconPadding"), Integer))
        Me.btnRotX.Image = My.Resources.Resources.rotationZ
        Me.btnRotX.Name = "btnRotX"
        Me.btnRotX.TabStop = False
        Me.btnRotX.Tag = "0"
        Me.ToolTip.SetToolTip(Me.btnRotX, resources.GetString("btnRotX.ToolTip"))
        Me.btnRotX.UseVisualStyleBackColor = True
        '
        'btnBrowseComponent
        '
        resources.ApplyResources(Me.btnBrowseComponent, "btnBrowseComponent")
        Me.ErrorProvider.SetError(Me.btnBrowseComponent, resources.GetString("btnBrowseComponent.Error"))
        Me.btnBrowseComponent.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnBrowseComponent, CType(resources.GetObject("btnBrowseComponent.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnBrowseComponent, CType(resources.GetObject("btnBrowseComponent.IconPadding"), Integer))
        Me.btnBrowseComponent.Image = My.Resources.Resources.Add_HWLibrary
        Me.btnBrowseComponent.Name = "btnBrowseComponent"
        Me.btnBrowseComponent.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnBrowseComponent, resources.GetString("btnBrowseComponent.ToolTip"))
        Me.btnBrowseComponent.UseVisualStyleBackColor = True
        '
        'lblN
        '
        resources.ApplyResources(Me.lblN, "lblN")
        Me.ErrorProvider.SetError(Me.lblN, resources.GetString("lblN.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblN, CType(resources.GetObject("lblN.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblN, CType(resources.GetObject("lblN.IconPadding"), Integer))
        Me.lblN.Name = "lblN"
        Me.ToolTip.SetToolTip(Me.lblN, resources.GetString("lblN.ToolTip"))
        '
        'txtHWName
        '
        resources.ApplyResources(Me.txtHWName, "txtHWName")
        Me.ErrorProvider.SetError(Me.txtHWName, resources.GetString("txtHWName.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtHWName, CType(resources.GetObject("txtHWName.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtHWName, CType(resources.GetObject("txtHWName.IconPadding"), Integer))
        Me.txtHWName.Name = "txtHWName"
        Me.txtHWName.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtHWName, resources.GetString("txtHWName.ToolTip"))
        '
        'lblD1
        '
        resources.ApplyResources(Me.lblD1, "lblD1")
        Me.ErrorProvider.SetError(Me.lblD1, resources.GetString("lblD1.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblD1, CType(resources.GetObject("lblD1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblD1, CType(resources.GetObject("lblD1.IconPadding"), Integer))
        Me.lblD1.Name = "lblD1"
        Me.ToolTip.SetToolTip(Me.lblD1, resources.GetString("lblD1.ToolTip"))
        '
        'lblP
        '
        resources.ApplyResources(Me.lblP, "lblP")
        Me.ErrorProvider.SetError(Me.lblP, resources.GetString("lblP.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblP, CType(resources.GetObject("lblP.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblP, CType(resources.GetObject("lblP.IconPadding"), Integer))
        Me.lblP.Name = "lblP"
        Me.ToolTip.SetToolTip(Me.lblP, resources.GetString("lblP.ToolTip"))
        '
        'lblElements
        '
        resources.ApplyResources(Me.lblElements, "lblElements")
        Me.ErrorProvider.SetError(Me.lblElements, resources.GetString("lblElements.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblElements, CType(resources.GetObject("lblElements.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblElements, CType(resources.GetObject("lblElements.IconPadding"), Integer))
        Me.lblElements.Name = "lblElements"
        Me.ToolTip.SetToolTip(Me.lblElements, resources.GetString("lblElements.ToolTip"))
        '
        'lblD0
        '
        resources.ApplyResources(Me.lblD0, "lblD0")
        Me.ErrorProvider.SetError(Me.lblD0, resources.GetString("lblD0.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblD0, CType(resources.GetObject("lblD0.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblD0, CType(resources.GetObject("lblD0.IconPadding"), Integer))
        Me.lblD0.Name = "lblD0"
        Me.ToolTip.SetToolTip(Me.lblD0, resources.GetString("lblD0.ToolTip"))
        '
        'lblEndDist
        '
        resources.ApplyResources(Me.lblEndDist, "lblEndDist")
        Me.ErrorProvider.SetError(Me.lblEndDist, resources.GetString("lblEndDist.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblEndDist, CType(resources.GetObject("lblEndDist.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblEndDist, CType(resources.GetObject("lblEndDist.IconPadding"), Integer))
        Me.lblEndDist.Name = "lblEndDist"
        Me.ToolTip.SetToolTip(Me.lblEndDist, resources.GetString("lblEndDist.ToolTip"))
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.ErrorProvider.SetError(Me.lblStep, resources.GetString("lblStep.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblStep, CType(resources.GetObject("lblStep.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblStep, CType(resources.GetObject("lblStep.IconPadding"), Integer))
        Me.lblStep.Name = "lblStep"
        Me.ToolTip.SetToolTip(Me.lblStep, resources.GetString("lblStep.ToolTip"))
        '
        'lblStartDist
        '
        resources.ApplyResources(Me.lblStartDist, "lblStartDist")
        Me.ErrorProvider.SetError(Me.lblStartDist, resources.GetString("lblStartDist.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.lblStartDist, CType(resources.GetObject("lblStartDist.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.lblStartDist, CType(resources.GetObject("lblStartDist.IconPadding"), Integer))
        Me.lblStartDist.Name = "lblStartDist"
        Me.ToolTip.SetToolTip(Me.lblStartDist, resources.GetString("lblStartDist.ToolTip"))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.ErrorProvider.SetError(Me.Label5, resources.GetString("Label5.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label5, CType(resources.GetObject("Label5.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label5, CType(resources.GetObject("Label5.IconPadding"), Integer))
        Me.Label5.Name = "Label5"
        Me.ToolTip.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.ErrorProvider.SetError(Me.Label4, resources.GetString("Label4.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label4, CType(resources.GetObject("Label4.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label4, CType(resources.GetObject("Label4.IconPadding"), Integer))
        Me.Label4.Name = "Label4"
        Me.ToolTip.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.ErrorProvider.SetError(Me.Label3, resources.GetString("Label3.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label3, CType(resources.GetObject("Label3.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label3, CType(resources.GetObject("Label3.IconPadding"), Integer))
        Me.Label3.Name = "Label3"
        Me.ToolTip.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'GroupOriginEdge
        '
        resources.ApplyResources(Me.GroupOriginEdge, "GroupOriginEdge")
        Me.GroupOriginEdge.Controls.Add(Me.btnSwitchToFace)
        Me.GroupOriginEdge.Controls.Add(Me.Label9)
        Me.GroupOriginEdge.Controls.Add(Me.txtOffset)
        Me.GroupOriginEdge.Controls.Add(Me.ComboFace)
        Me.GroupOriginEdge.Controls.Add(Me.Label8)
        Me.ErrorProvider.SetError(Me.GroupOriginEdge, resources.GetString("GroupOriginEdge.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupOriginEdge, CType(resources.GetObject("GroupOriginEdge.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupOriginEdge, CType(resources.GetObject("GroupOriginEdge.IconPadding"), Integer))
        Me.GroupOriginEdge.Name = "GroupOriginEdge"
        Me.GroupOriginEdge.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupOriginEdge, resources.GetString("GroupOriginEdge.ToolTip"))
        '
        'btnSwitchToFace
        '
        resources.ApplyResources(Me.btnSwitchToFace, "btnSwitchToFace")
        Me.ErrorProvider.SetError(Me.btnSwitchToFace, resources.GetString("btnSwitchToFace.Error"))
        Me.btnSwitchToFace.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnSwitchToFace, CType(resources.GetObject("btnSwitchToFace.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnSwitchToFace, CType(resources.GetObject("btnSwitchToFace.IconPadding"), Integer))
        Me.btnSwitchToFace.Image = My.Resources.Resources.Triade
        Me.btnSwitchToFace.Name = "btnSwitchToFace"
        Me.btnSwitchToFace.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSwitchToFace, resources.GetString("btnSwitchToFace.ToolTip"))
        Me.btnSwitchToFace.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.ErrorProvider.SetError(Me.Label9, resources.GetString("Label9.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label9, CType(resources.GetObject("Label9.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label9, CType(resources.GetObject("Label9.IconPadding"), Integer))
        Me.Label9.Name = "Label9"
        Me.ToolTip.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'txtOffset
        '
        resources.ApplyResources(Me.txtOffset, "txtOffset")
        Me.ErrorProvider.SetError(Me.txtOffset, resources.GetString("txtOffset.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtOffset, CType(resources.GetObject("txtOffset.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtOffset, CType(resources.GetObject("txtOffset.IconPadding"), Integer))
        Me.txtOffset.Name = "txtOffset"
        Me.ToolTip.SetToolTip(Me.txtOffset, resources.GetString("txtOffset.ToolTip"))
        '
        'ComboFace
        '
        resources.ApplyResources(Me.ComboFace, "ComboFace")
        Me.ComboFace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboFace, resources.GetString("ComboFace.Error"))
        Me.ComboFace.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboFace, CType(resources.GetObject("ComboFace.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboFace, CType(resources.GetObject("ComboFace.IconPadding"), Integer))
        Me.ComboFace.Name = "ComboFace"
        Me.ToolTip.SetToolTip(Me.ComboFace, resources.GetString("ComboFace.ToolTip"))
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.ErrorProvider.SetError(Me.Label8, resources.GetString("Label8.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label8, CType(resources.GetObject("Label8.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label8, CType(resources.GetObject("Label8.IconPadding"), Integer))
        Me.Label8.Name = "Label8"
        Me.ToolTip.SetToolTip(Me.Label8, resources.GetString("Label8.ToolTip"))
        '
        'ToggleOppositeSide
        '
        resources.ApplyResources(Me.ToggleOppositeSide, "ToggleOppositeSide")
        Appearance3.Image = My.Resources.Resources.oppositeface
        resources.ApplyResources(Appearance3, "Appearance3")
        Me.ToggleOppositeSide.Appearance = Appearance3
        Me.ToggleOppositeSide.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Appearance4.Image = My.Resources.Resources.oppositeface_TIC
        resources.ApplyResources(Appearance4, "Appearance4")
        Me.ToggleOppositeSide.CheckedAppearance = Appearance4
        Me.ErrorProvider.SetError(Me.ToggleOppositeSide, resources.GetString("ToggleOppositeSide.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleOppositeSide, CType(resources.GetObject("ToggleOppositeSide.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleOppositeSide, CType(resources.GetObject("ToggleOppositeSide.IconPadding"), Integer))
        Me.ToggleOppositeSide.Name = "ToggleOppositeSide"
        Me.ToggleOppositeSide.Style = Infragistics.Win.EditCheckStyle.Button
        Me.ToolTip.SetToolTip(Me.ToggleOppositeSide, resources.GetString("ToggleOppositeSide.ToolTip"))
        '
        'ToggleDrill
        '
        resources.ApplyResources(Me.ToggleDrill, "ToggleDrill")
        Appearance5.Image = My.Resources.Resources.preview_drill
        resources.ApplyResources(Appearance5, "Appearance5")
        Me.ToggleDrill.Appearance = Appearance5
        Me.ToggleDrill.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Appearance6.Image = My.Resources.Resources.preview_drill_TIC
        resources.ApplyResources(Appearance6, "Appearance6")
        Me.ToggleDrill.CheckedAppearance = Appearance6
        Me.ErrorProvider.SetError(Me.ToggleDrill, resources.GetString("ToggleDrill.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleDrill, CType(resources.GetObject("ToggleDrill.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleDrill, CType(resources.GetObject("ToggleDrill.IconPadding"), Integer))
        Me.ToggleDrill.Name = "ToggleDrill"
        Me.ToggleDrill.Style = Infragistics.Win.EditCheckStyle.Button
        Me.ToolTip.SetToolTip(Me.ToggleDrill, resources.GetString("ToggleDrill.ToolTip"))
        '
        'TogglePreview
        '
        resources.ApplyResources(Me.TogglePreview, "TogglePreview")
        Appearance7.Image = My.Resources.Resources.preview_hw
        resources.ApplyResources(Appearance7, "Appearance7")
        Me.TogglePreview.Appearance = Appearance7
        Me.TogglePreview.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Appearance8.Image = My.Resources.Resources.preview_hw_TIC
        resources.ApplyResources(Appearance8, "Appearance8")
        Me.TogglePreview.CheckedAppearance = Appearance8
        Me.ErrorProvider.SetError(Me.TogglePreview, resources.GetString("TogglePreview.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.TogglePreview, CType(resources.GetObject("TogglePreview.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.TogglePreview, CType(resources.GetObject("TogglePreview.IconPadding"), Integer))
        Me.TogglePreview.Name = "TogglePreview"
        Me.TogglePreview.Style = Infragistics.Win.EditCheckStyle.Button
        Me.ToolTip.SetToolTip(Me.TogglePreview, resources.GetString("TogglePreview.ToolTip"))
        '
        'GroupSelectConfig
        '
        resources.ApplyResources(Me.GroupSelectConfig, "GroupSelectConfig")
        Me.GroupSelectConfig.Controls.Add(Me.btnAddNewConfig)
        Me.GroupSelectConfig.Controls.Add(Me.btnDeleteConfiguration)
        Me.GroupSelectConfig.Controls.Add(Me.ComboConfig)
        Me.ErrorProvider.SetError(Me.GroupSelectConfig, resources.GetString("GroupSelectConfig.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupSelectConfig, CType(resources.GetObject("GroupSelectConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupSelectConfig, CType(resources.GetObject("GroupSelectConfig.IconPadding"), Integer))
        Me.GroupSelectConfig.Name = "GroupSelectConfig"
        Me.GroupSelectConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupSelectConfig, resources.GetString("GroupSelectConfig.ToolTip"))
        '
        'btnAddNewConfig
        '
        resources.ApplyResources(Me.btnAddNewConfig, "btnAddNewConfig")
        Me.ErrorProvider.SetError(Me.btnAddNewConfig, resources.GetString("btnAddNewConfig.Error"))
        Me.btnAddNewConfig.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnAddNewConfig, CType(resources.GetObject("btnAddNewConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnAddNewConfig, CType(resources.GetObject("btnAddNewConfig.IconPadding"), Integer))
        Me.btnAddNewConfig.Image = My.Resources.Resources.config_add
        Me.btnAddNewConfig.Name = "btnAddNewConfig"
        Me.btnAddNewConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnAddNewConfig, resources.GetString("btnAddNewConfig.ToolTip"))
        Me.btnAddNewConfig.UseVisualStyleBackColor = True
        '
        'btnDeleteConfiguration
        '
        resources.ApplyResources(Me.btnDeleteConfiguration, "btnDeleteConfiguration")
        Me.ErrorProvider.SetError(Me.btnDeleteConfiguration, resources.GetString("btnDeleteConfiguration.Error"))
        Me.btnDeleteConfiguration.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnDeleteConfiguration, CType(resources.GetObject("btnDeleteConfiguration.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnDeleteConfiguration, CType(resources.GetObject("btnDeleteConfiguration.IconPadding"), Integer))
        Me.btnDeleteConfiguration.Image = My.Resources.Resources.config_del
        Me.btnDeleteConfiguration.Name = "btnDeleteConfiguration"
        Me.btnDeleteConfiguration.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnDeleteConfiguration, resources.GetString("btnDeleteConfiguration.ToolTip"))
        Me.btnDeleteConfiguration.UseVisualStyleBackColor = True
        '
        'ComboConfig
        '
        resources.ApplyResources(Me.ComboConfig, "ComboConfig")
        Me.ComboConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboConfig, resources.GetString("ComboConfig.Error"))
        Me.ComboConfig.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboConfig, CType(resources.GetObject("ComboConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboConfig, CType(resources.GetObject("ComboConfig.IconPadding"), Integer))
        Me.ComboConfig.Name = "ComboConfig"
        Me.ToolTip.SetToolTip(Me.ComboConfig, resources.GetString("ComboConfig.ToolTip"))
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.ErrorProvider.SetError(Me.btnInfo, resources.GetString("btnInfo.Error"))
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnInfo, CType(resources.GetObject("btnInfo.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnInfo, CType(resources.GetObject("btnInfo.IconPadding"), Integer))
        Me.btnInfo.Image = My.Resources.Resources.info_16
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'PanelParam
        '
        resources.ApplyResources(Me.PanelParam, "PanelParam")
        Me.PanelParam.Controls.Add(Me.ToggleParams)
        Me.ErrorProvider.SetError(Me.PanelParam, resources.GetString("PanelParam.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.PanelParam, CType(resources.GetObject("PanelParam.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.PanelParam, CType(resources.GetObject("PanelParam.IconPadding"), Integer))
        Me.PanelParam.Name = "PanelParam"
        Me.ToolTip.SetToolTip(Me.PanelParam, resources.GetString("PanelParam.ToolTip"))
        '
        'ToggleParams
        '
        resources.ApplyResources(Me.ToggleParams, "ToggleParams")
        Me.ErrorProvider.SetError(Me.ToggleParams, resources.GetString("ToggleParams.Error"))
        Me.ToggleParams.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.ToggleParams, CType(resources.GetObject("ToggleParams.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleParams, CType(resources.GetObject("ToggleParams.IconPadding"), Integer))
        Me.ToggleParams.Image = My.Resources.Resources.Params
        Me.ToggleParams.Name = "ToggleParams"
        Me.ToolTip.SetToolTip(Me.ToggleParams, resources.GetString("ToggleParams.ToolTip"))
        Me.ToggleParams.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.ErrorProvider.SetError(Me.btnApply, resources.GetString("btnApply.Error"))
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnApply, CType(resources.GetObject("btnApply.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnApply, CType(resources.GetObject("btnApply.IconPadding"), Integer))
        Me.btnApply.Image = My.Resources.Resources.add_32
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'GroupParameters
        '
        resources.ApplyResources(Me.GroupParameters, "GroupParameters")
        Me.GroupParameters.Controls.Add(Me.txtParamZ)
        Me.GroupParameters.Controls.Add(Me.txtParamY)
        Me.GroupParameters.Controls.Add(Me.TxtParamX)
        Me.ErrorProvider.SetError(Me.GroupParameters, resources.GetString("GroupParameters.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupParameters, CType(resources.GetObject("GroupParameters.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupParameters, CType(resources.GetObject("GroupParameters.IconPadding"), Integer))
        Me.GroupParameters.Name = "GroupParameters"
        Me.GroupParameters.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupParameters, resources.GetString("GroupParameters.ToolTip"))
        '
        'txtParamZ
        '
        resources.ApplyResources(Me.txtParamZ, "txtParamZ")
        Me.txtParamZ.BackColor = System.Drawing.Color.LightBlue
        Me.ErrorProvider.SetError(Me.txtParamZ, resources.GetString("txtParamZ.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtParamZ, CType(resources.GetObject("txtParamZ.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtParamZ, CType(resources.GetObject("txtParamZ.IconPadding"), Integer))
        Me.txtParamZ.Name = "txtParamZ"
        Me.ToolTip.SetToolTip(Me.txtParamZ, resources.GetString("txtParamZ.ToolTip"))
        '
        'txtParamY
        '
        resources.ApplyResources(Me.txtParamY, "txtParamY")
        Me.txtParamY.BackColor = System.Drawing.Color.PaleGreen
        Me.ErrorProvider.SetError(Me.txtParamY, resources.GetString("txtParamY.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtParamY, CType(resources.GetObject("txtParamY.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtParamY, CType(resources.GetObject("txtParamY.IconPadding"), Integer))
        Me.txtParamY.Name = "txtParamY"
        Me.ToolTip.SetToolTip(Me.txtParamY, resources.GetString("txtParamY.ToolTip"))
        '
        'TxtParamX
        '
        resources.ApplyResources(Me.TxtParamX, "TxtParamX")
        Me.TxtParamX.BackColor = System.Drawing.Color.Pink
        Me.ErrorProvider.SetError(Me.TxtParamX, resources.GetString("TxtParamX.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.TxtParamX, CType(resources.GetObject("TxtParamX.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.TxtParamX, CType(resources.GetObject("TxtParamX.IconPadding"), Integer))
        Me.TxtParamX.Name = "TxtParamX"
        Me.ToolTip.SetToolTip(Me.TxtParamX, resources.GetString("TxtParamX.ToolTip"))
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.ErrorProvider.SetError(Me.btnOk, resources.GetString("btnOk.Error"))
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnOk, CType(resources.GetObject("btnOk.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnOk, CType(resources.GetObject("btnOk.IconPadding"), Integer))
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.ErrorProvider.SetError(Me.btnCancel, resources.GetString("btnCancel.Error"))
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnCancel, CType(resources.GetObject("btnCancel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnCancel, CType(resources.GetObject("btnCancel.IconPadding"), Integer))
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupOriginVertex
        '
        resources.ApplyResources(Me.GroupOriginVertex, "GroupOriginVertex")
        Me.GroupOriginVertex.Controls.Add(Me.txtZ)
        Me.GroupOriginVertex.Controls.Add(Me.OptDirectionY)
        Me.GroupOriginVertex.Controls.Add(Me.OptDirectionX)
        Me.GroupOriginVertex.Controls.Add(Me.txtY)
        Me.GroupOriginVertex.Controls.Add(Me.txtX)
        Me.GroupOriginVertex.Controls.Add(Me.ComboVertex)
        Me.GroupOriginVertex.Controls.Add(Me.Label2)
        Me.GroupOriginVertex.Controls.Add(Me.Label1)
        Me.ErrorProvider.SetError(Me.GroupOriginVertex, resources.GetString("GroupOriginVertex.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupOriginVertex, CType(resources.GetObject("GroupOriginVertex.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupOriginVertex, CType(resources.GetObject("GroupOriginVertex.IconPadding"), Integer))
        Me.GroupOriginVertex.Name = "GroupOriginVertex"
        Me.GroupOriginVertex.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupOriginVertex, resources.GetString("GroupOriginVertex.ToolTip"))
        '
        'txtZ
        '
        resources.ApplyResources(Me.txtZ, "txtZ")
        Me.txtZ.BackColor = System.Drawing.Color.LightBlue
        Me.ErrorProvider.SetError(Me.txtZ, resources.GetString("txtZ.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtZ, CType(resources.GetObject("txtZ.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtZ, CType(resources.GetObject("txtZ.IconPadding"), Integer))
        Me.txtZ.Name = "txtZ"
        Me.ToolTip.SetToolTip(Me.txtZ, resources.GetString("txtZ.ToolTip"))
        '
        'OptDirectionY
        '
        resources.ApplyResources(Me.OptDirectionY, "OptDirectionY")
        Me.ErrorProvider.SetError(Me.OptDirectionY, resources.GetString("OptDirectionY.Error"))
        Me.OptDirectionY.ForeColor = System.Drawing.Color.DarkGreen
        Me.ErrorProvider.SetIconAlignment(Me.OptDirectionY, CType(resources.GetObject("OptDirectionY.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.OptDirectionY, CType(resources.GetObject("OptDirectionY.IconPadding"), Integer))
        Me.OptDirectionY.Name = "OptDirectionY"
        Me.OptDirectionY.TabStop = True
        Me.ToolTip.SetToolTip(Me.OptDirectionY, resources.GetString("OptDirectionY.ToolTip"))
        Me.OptDirectionY.UseVisualStyleBackColor = True
        '
        'OptDirectionX
        '
        resources.ApplyResources(Me.OptDirectionX, "OptDirectionX")
        Me.ErrorProvider.SetError(Me.OptDirectionX, resources.GetString("OptDirectionX.Error"))
        Me.OptDirectionX.ForeColor = System.Drawing.Color.Red
        Me.ErrorProvider.SetIconAlignment(Me.OptDirectionX, CType(resources.GetObject("OptDirectionX.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.OptDirectionX, CType(resources.GetObject("OptDirectionX.IconPadding"), Integer))
        Me.OptDirectionX.Name = "OptDirectionX"
        Me.OptDirectionX.TabStop = True
        Me.ToolTip.SetToolTip(Me.OptDirectionX, resources.GetString("OptDirectionX.ToolTip"))
        Me.OptDirectionX.UseVisualStyleBackColor = True
        '
        'txtY
        '
        resources.ApplyResources(Me.txtY, "txtY")
        Me.txtY.BackColor = System.Drawing.Color.PaleGreen
        Me.ErrorProvider.SetError(Me.txtY, resources.GetString("txtY.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtY, CType(resources.GetObject("txtY.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtY, CType(resources.GetObject("txtY.IconPadding"), Integer))
        Me.txtY.Name = "txtY"
        Me.ToolTip.SetToolTip(Me.txtY, resources.GetString("txtY.ToolTip"))
        '
        'txtX
        '
        resources.ApplyResources(Me.txtX, "txtX")
        Me.txtX.BackColor = System.Drawing.Color.Pink
        Me.ErrorProvider.SetError(Me.txtX, resources.GetString("txtX.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtX, CType(resources.GetObject("txtX.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtX, CType(resources.GetObject("txtX.IconPadding"), Integer))
        Me.txtX.Name = "txtX"
        Me.ToolTip.SetToolTip(Me.txtX, resources.GetString("txtX.ToolTip"))
        '
        'ComboVertex
        '
        resources.ApplyResources(Me.ComboVertex, "ComboVertex")
        Me.ComboVertex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboVertex, resources.GetString("ComboVertex.Error"))
        Me.ComboVertex.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboVertex, CType(resources.GetObject("ComboVertex.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboVertex, CType(resources.GetObject("ComboVertex.IconPadding"), Integer))
        Me.ComboVertex.Name = "ComboVertex"
        Me.ToolTip.SetToolTip(Me.ComboVertex, resources.GetString("ComboVertex.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.ErrorProvider.SetError(Me.Label2, resources.GetString("Label2.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label2, CType(resources.GetObject("Label2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label2, CType(resources.GetObject("Label2.IconPadding"), Integer))
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.ErrorProvider.SetError(Me.Label1, resources.GetString("Label1.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label1, CType(resources.GetObject("Label1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label1, CType(resources.GetObject("Label1.IconPadding"), Integer))
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.ErrorProvider.SetError(Me.PicPreview, resources.GetString("PicPreview.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.PicPreview, CType(resources.GetObject("PicPreview.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.PicPreview, CType(resources.GetObject("PicPreview.IconPadding"), Integer))
        Me.PicPreview.Image = My.Resources.Resources.Mode0
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.PicPreview, resources.GetString("PicPreview.ToolTip"))
        '
        'GroupConfig
        '
        resources.ApplyResources(Me.GroupConfig, "GroupConfig")
        Me.GroupConfig.Controls.Add(Me.ToggleSinglePlacement)
        Me.GroupConfig.Controls.Add(Me.btnLoadConfig)
        Me.GroupConfig.Controls.Add(Me.btnSaveAsConfig)
        Me.GroupConfig.Controls.Add(Me.GridConfig)
        Me.GroupConfig.Controls.Add(Me.GroupSaveConfig)
        Me.GroupConfig.Controls.Add(Me.txtConfigName)
        Me.GroupConfig.Controls.Add(Me.btnSaveConfig)
        Me.GroupConfig.Controls.Add(Me.btnRemoveRecord)
        Me.GroupConfig.Controls.Add(Me.btnAddNewRecord)
        Me.GroupConfig.Controls.Add(Me.BtnCloseConfig)
        Me.ErrorProvider.SetError(Me.GroupConfig, resources.GetString("GroupConfig.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupConfig, CType(resources.GetObject("GroupConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupConfig, CType(resources.GetObject("GroupConfig.IconPadding"), Integer))
        Me.GroupConfig.Name = "GroupConfig"
        Me.GroupConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupConfig, resources.GetString("GroupConfig.ToolTip"))
        '
        'ToggleSinglePlacement
        '
        resources.ApplyResources(Me.ToggleSinglePlacement, "ToggleSinglePlacement")
        Me.ErrorProvider.SetError(Me.ToggleSinglePlacement, resources.GetString("ToggleSinglePlacement.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleSinglePlacement, CType(resources.GetObject("ToggleSinglePlacement.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ToggleSinglePlacement, CType(resources.GetObject("ToggleSinglePlacement.IconPadding"), Integer))
        Me.ToggleSinglePlacement.Name = "ToggleSinglePlacement"
        Me.ToolTip.SetToolTip(Me.ToggleSinglePlacement, resources.GetString("ToggleSinglePlacement.ToolTip"))
        Me.ToggleSinglePlacement.UseVisualStyleBackColor = True
        '
        'btnLoadConfig
        '
        resources.ApplyResources(Me.btnLoadConfig, "btnLoadConfig")
        Me.ErrorProvider.SetError(Me.btnLoadConfig, resources.GetString("btnLoadConfig.Error"))
        Me.btnLoadConfig.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnLoadConfig, CType(resources.GetObject("btnLoadConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnLoadConfig, CType(resources.GetObject("btnLoadConfig.IconPadding"), Integer))
        Me.btnLoadConfig.Image = My.Resources.Resources.folder_open
        Me.btnLoadConfig.Name = "btnLoadConfig"
        Me.btnLoadConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnLoadConfig, resources.GetString("btnLoadConfig.ToolTip"))
        Me.btnLoadConfig.UseVisualStyleBackColor = True
        '
        'btnSaveAsConfig
        '
        resources.ApplyResources(Me.btnSaveAsConfig, "btnSaveAsConfig")
        Me.ErrorProvider.SetError(Me.btnSaveAsConfig, resources.GetString("btnSaveAsConfig.Error"))
        Me.btnSaveAsConfig.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnSaveAsConfig, CType(resources.GetObject("btnSaveAsConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnSaveAsConfig, CType(resources.GetObject("btnSaveAsConfig.IconPadding"), Integer))
        Me.btnSaveAsConfig.Image = My.Resources.Resources.save_as
        Me.btnSaveAsConfig.Name = "btnSaveAsConfig"
        Me.btnSaveAsConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSaveAsConfig, resources.GetString("btnSaveAsConfig.ToolTip"))
        Me.btnSaveAsConfig.UseVisualStyleBackColor = True
        '
        'GridConfig
        '
        resources.ApplyResources(Me.GridConfig, "GridConfig")
        Me.GridConfig.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ErrorProvider.SetError(Me.GridConfig, resources.GetString("GridConfig.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GridConfig, CType(resources.GetObject("GridConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GridConfig, CType(resources.GetObject("GridConfig.IconPadding"), Integer))
        Me.GridConfig.Name = "GridConfig"
        Me.ToolTip.SetToolTip(Me.GridConfig, resources.GetString("GridConfig.ToolTip"))
        '
        'GroupSaveConfig
        '
        resources.ApplyResources(Me.GroupSaveConfig, "GroupSaveConfig")
        Me.GroupSaveConfig.Controls.Add(Me.ComboLoadConfig)
        Me.GroupSaveConfig.Controls.Add(Me.Label6)
        Me.GroupSaveConfig.Controls.Add(Me.btnOKSave)
        Me.GroupSaveConfig.Controls.Add(Me.btnCancelSave)
        Me.GroupSaveConfig.Controls.Add(Me.txtNewConfigName)
        Me.ErrorProvider.SetError(Me.GroupSaveConfig, resources.GetString("GroupSaveConfig.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupSaveConfig, CType(resources.GetObject("GroupSaveConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupSaveConfig, CType(resources.GetObject("GroupSaveConfig.IconPadding"), Integer))
        Me.GroupSaveConfig.Name = "GroupSaveConfig"
        Me.GroupSaveConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupSaveConfig, resources.GetString("GroupSaveConfig.ToolTip"))
        '
        'ComboLoadConfig
        '
        resources.ApplyResources(Me.ComboLoadConfig, "ComboLoadConfig")
        Me.ComboLoadConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboLoadConfig, resources.GetString("ComboLoadConfig.Error"))
        Me.ComboLoadConfig.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboLoadConfig, CType(resources.GetObject("ComboLoadConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboLoadConfig, CType(resources.GetObject("ComboLoadConfig.IconPadding"), Integer))
        Me.ComboLoadConfig.Items.AddRange(New Object() {resources.GetString("ComboLoadConfig.Items"), resources.GetString("ComboLoadConfig.Items1"), resources.GetString("ComboLoadConfig.Items2"), resources.GetString("ComboLoadConfig.Items3")})
        Me.ComboLoadConfig.Name = "ComboLoadConfig"
        Me.ToolTip.SetToolTip(Me.ComboLoadConfig, resources.GetString("ComboLoadConfig.ToolTip"))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.ErrorProvider.SetError(Me.Label6, resources.GetString("Label6.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.Label6, CType(resources.GetObject("Label6.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.Label6, CType(resources.GetObject("Label6.IconPadding"), Integer))
        Me.Label6.Name = "Label6"
        Me.ToolTip.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'btnOKSave
        '
        resources.ApplyResources(Me.btnOKSave, "btnOKSave")
        Me.ErrorProvider.SetError(Me.btnOKSave, resources.GetString("btnOKSave.Error"))
        Me.btnOKSave.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnOKSave, CType(resources.GetObject("btnOKSave.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnOKSave, CType(resources.GetObject("btnOKSave.IconPadding"), Integer))
        Me.btnOKSave.Image = My.Resources.Resources.accept
        Me.btnOKSave.Name = "btnOKSave"
        Me.btnOKSave.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOKSave, resources.GetString("btnOKSave.ToolTip"))
        Me.btnOKSave.UseVisualStyleBackColor = True
        '
        'btnCancelSave
        '
        resources.ApplyResources(Me.btnCancelSave, "btnCancelSave")
        Me.ErrorProvider.SetError(Me.btnCancelSave, resources.GetString("btnCancelSave.Error"))
        Me.btnCancelSave.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnCancelSave, CType(resources.GetObject("btnCancelSave.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnCancelSave, CType(resources.GetObject("btnCancelSave.IconPadding"), Integer))
        Me.btnCancelSave.Image = My.Resources.Resources.cancel16
        Me.btnCancelSave.Name = "btnCancelSave"
        Me.btnCancelSave.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancelSave, resources.GetString("btnCancelSave.ToolTip"))
        Me.btnCancelSave.UseVisualStyleBackColor = True
        '
        'txtNewConfigName
        '
        resources.ApplyResources(Me.txtNewConfigName, "txtNewConfigName")
        Me.ErrorProvider.SetError(Me.txtNewConfigName, resources.GetString("txtNewConfigName.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtNewConfigName, CType(resources.GetObject("txtNewConfigName.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtNewConfigName, CType(resources.GetObject("txtNewConfigName.IconPadding"), Integer))
        Me.txtNewConfigName.Name = "txtNewConfigName"
        Me.ToolTip.SetToolTip(Me.txtNewConfigName, resources.GetString("txtNewConfigName.ToolTip"))
        '
        'txtConfigName
        '
        resources.ApplyResources(Me.txtConfigName, "txtConfigName")
        Me.ErrorProvider.SetError(Me.txtConfigName, resources.GetString("txtConfigName.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.txtConfigName, CType(resources.GetObject("txtConfigName.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.txtConfigName, CType(resources.GetObject("txtConfigName.IconPadding"), Integer))
        Me.txtConfigName.Name = "txtConfigName"
        Me.txtConfigName.ReadOnly = True
        Me.txtConfigName.TabStop = False
        Me.ToolTip.SetToolTip(Me.txtConfigName, resources.GetString("txtConfigName.ToolTip"))
        '
        'btnSaveConfig
        '
        resources.ApplyResources(Me.btnSaveConfig, "btnSaveConfig")
        Me.ErrorProvider.SetError(Me.btnSaveConfig, resources.GetString("btnSaveConfig.Error"))
        Me.btnSaveConfig.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnSaveConfig, CType(resources.GetObject("btnSaveConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnSaveConfig, CType(resources.GetObject("btnSaveConfig.IconPadding"), Integer))
        Me.btnSaveConfig.Image = My.Resources.Resources.config_save
        Me.btnSaveConfig.Name = "btnSaveConfig"
        Me.btnSaveConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSaveConfig, resources.GetString("btnSaveConfig.ToolTip"))
        Me.btnSaveConfig.UseVisualStyleBackColor = True
        '
        'btnRemoveRecord
        '
        resources.ApplyResources(Me.btnRemoveRecord, "btnRemoveRecord")
        Me.ErrorProvider.SetError(Me.btnRemoveRecord, resources.GetString("btnRemoveRecord.Error"))
        Me.btnRemoveRecord.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnRemoveRecord, CType(resources.GetObject("btnRemoveRecord.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnRemoveRecord, CType(resources.GetObject("btnRemoveRecord.IconPadding"), Integer))
        Me.btnRemoveRecord.Image = My.Resources.Resources.row_del
        Me.btnRemoveRecord.Name = "btnRemoveRecord"
        Me.btnRemoveRecord.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnRemoveRecord, resources.GetString("btnRemoveRecord.ToolTip"))
        Me.btnRemoveRecord.UseVisualStyleBackColor = True
        '
        'btnAddNewRecord
        '
        resources.ApplyResources(Me.btnAddNewRecord, "btnAddNewRecord")
        Me.ErrorProvider.SetError(Me.btnAddNewRecord, resources.GetString("btnAddNewRecord.Error"))
        Me.btnAddNewRecord.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnAddNewRecord, CType(resources.GetObject("btnAddNewRecord.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnAddNewRecord, CType(resources.GetObject("btnAddNewRecord.IconPadding"), Integer))
        Me.btnAddNewRecord.Image = My.Resources.Resources.row_add
        Me.btnAddNewRecord.Name = "btnAddNewRecord"
        Me.btnAddNewRecord.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnAddNewRecord, resources.GetString("btnAddNewRecord.ToolTip"))
        Me.btnAddNewRecord.UseVisualStyleBackColor = True
        '
        'BtnCloseConfig
        '
        resources.ApplyResources(Me.BtnCloseConfig, "BtnCloseConfig")
        Me.ErrorProvider.SetError(Me.BtnCloseConfig, resources.GetString("BtnCloseConfig.Error"))
        Me.BtnCloseConfig.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnCloseConfig, CType(resources.GetObject("BtnCloseConfig.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.BtnCloseConfig, CType(resources.GetObject("BtnCloseConfig.IconPadding"), Integer))
        Me.BtnCloseConfig.Image = My.Resources.Resources.cancel16
        Me.BtnCloseConfig.Name = "BtnCloseConfig"
        Me.BtnCloseConfig.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnCloseConfig, resources.GetString("BtnCloseConfig.ToolTip"))
        Me.BtnCloseConfig.UseVisualStyleBackColor = True
        '
        'btnRot
        '
        resources.ApplyResources(Me.btnRot, "btnRot")
        Me.ErrorProvider.SetError(Me.btnRot, resources.GetString("btnRot.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.btnRot, CType(resources.GetObject("btnRot.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnRot, CType(resources.GetObject("btnRot.IconPadding"), Integer))
        Me.btnRot.Name = "btnRot"
        Me.ToolTip.SetToolTip(Me.btnRot, resources.GetString("btnRot.ToolTip"))
        Me.btnRot.UseVisualStyleBackColor = True
        '
        'btnSelectHW
        '
        resources.ApplyResources(Me.btnSelectHW, "btnSelectHW")
        Me.ErrorProvider.SetError(Me.btnSelectHW, resources.GetString("btnSelectHW.Error"))
        Me.ErrorProvider.SetIconAlignment(Me.btnSelectHW, CType(resources.GetObject("btnSelectHW.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.btnSelectHW, CType(resources.GetObject("btnSelectHW.IconPadding"), Integer))
        Me.btnSelectHW.Name = "btnSelectHW"
        Me.ToolTip.SetToolTip(Me.btnSelectHW, resources.GetString("btnSelectHW.ToolTip"))
        Me.btnSelectHW.UseVisualStyleBackColor = True
        '
        'ComboTh
        '
        resources.ApplyResources(Me.ComboTh, "ComboTh")
        Me.ErrorProvider.SetError(Me.ComboTh, resources.GetString("ComboTh.Error"))
        Me.ComboTh.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboTh, CType(resources.GetObject("ComboTh.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboTh, CType(resources.GetObject("ComboTh.IconPadding"), Integer))
        Me.ComboTh.Name = "ComboTh"
        Me.ToolTip.SetToolTip(Me.ComboTh, resources.GetString("ComboTh.ToolTip"))
        '
        'ComboLen
        '
        resources.ApplyResources(Me.ComboLen, "ComboLen")
        Me.ErrorProvider.SetError(Me.ComboLen, resources.GetString("ComboLen.Error"))
        Me.ComboLen.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboLen, CType(resources.GetObject("ComboLen.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboLen, CType(resources.GetObject("ComboLen.IconPadding"), Integer))
        Me.ComboLen.Name = "ComboLen"
        Me.ToolTip.SetToolTip(Me.ComboLen, resources.GetString("ComboLen.ToolTip"))
        '
        'ComboCMode
        '
        resources.ApplyResources(Me.ComboCMode, "ComboCMode")
        Me.ComboCMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboCMode, resources.GetString("ComboCMode.Error"))
        Me.ComboCMode.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboCMode, CType(resources.GetObject("ComboCMode.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboCMode, CType(resources.GetObject("ComboCMode.IconPadding"), Integer))
        Me.ComboCMode.Name = "ComboCMode"
        Me.ToolTip.SetToolTip(Me.ComboCMode, resources.GetString("ComboCMode.ToolTip"))
        '
        'ComboCStep
        '
        resources.ApplyResources(Me.ComboCStep, "ComboCStep")
        Me.ErrorProvider.SetError(Me.ComboCStep, resources.GetString("ComboCStep.Error"))
        Me.ComboCStep.FormattingEnabled = True
        Me.ErrorProvider.SetIconAlignment(Me.ComboCStep, CType(resources.GetObject("ComboCStep.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.ComboCStep, CType(resources.GetObject("ComboCStep.IconPadding"), Integer))
        Me.ComboCStep.Name = "ComboCStep"
        Me.ToolTip.SetToolTip(Me.ComboCStep, resources.GetString("ComboCStep.ToolTip"))
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        Me.ErrorProvider.ContainerControl = Me
        resources.ApplyResources(Me.ErrorProvider, "ErrorProvider")
        '
        'dlgHWPlacement
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboCStep)
        Me.Controls.Add(Me.ComboCMode)
        Me.Controls.Add(Me.ComboLen)
        Me.Controls.Add(Me.ComboTh)
        Me.Controls.Add(Me.btnSelectHW)
        Me.Controls.Add(Me.btnRot)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupConfig)
        Me.Controls.Add(Me.PanelHW)
        Me.Controls.Add(Me.TreeHW)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWPlacement"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.TreeHW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelHW.ResumeLayout(False)
        CType(Me.ToggleMirror, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPlacement.ResumeLayout(False)
        Me.PanelPlacement.PerformLayout()
        Me.TabConfigs.ResumeLayout(False)
        Me.GroupPlacement.ResumeLayout(False)
        Me.GroupPlacement.PerformLayout()
        Me.GroupOriginEdge.ResumeLayout(False)
        Me.GroupOriginEdge.PerformLayout()
        CType(Me.ToggleOppositeSide, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToggleDrill, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TogglePreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupSelectConfig.ResumeLayout(False)
        Me.PanelParam.ResumeLayout(False)
        Me.GroupParameters.ResumeLayout(False)
        Me.GroupParameters.PerformLayout()
        Me.GroupOriginVertex.ResumeLayout(False)
        Me.GroupOriginVertex.PerformLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupConfig.ResumeLayout(False)
        Me.GroupConfig.PerformLayout()
        CType(Me.GridConfig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupSaveConfig.ResumeLayout(False)
        Me.GroupSaveConfig.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
