<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHWLibraryMgr
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHWLibraryMgr))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim CancelToolBarButton1 As devDept.Eyeshot.CancelToolBarButton = New devDept.Eyeshot.CancelToolBarButton("Cancel", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim ProgressBar1 As devDept.Eyeshot.ProgressBar = New devDept.Eyeshot.ProgressBar(devDept.Eyeshot.ProgressBar.styleType.overlay, 0, "Idle", System.Drawing.Color.Black, System.Drawing.Color.Transparent, System.Drawing.Color.Green, 1.0R, True, CancelToolBarButton1, False, 0.1R, True)
        Dim BackgroundSettings1 As devDept.Graphics.BackgroundSettings = New devDept.Graphics.BackgroundSettings(devDept.Graphics.backgroundStyleType.Gradient, System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer)), 0.75R, Nothing, devDept.Graphics.colorThemeType.Light, 0.33R)
        Dim Camera1 As devDept.Eyeshot.Camera = New devDept.Eyeshot.Camera(New devDept.Geometry.Point3D(0.0R, 0.0R, 50.0R), 600.0R, New devDept.Geometry.Quaternion(0.086824088833465171R, 0.15038373318043533R, 0.49240387650610401R, 0.85286853195244338R), devDept.Graphics.projectionType.Orthographic, 50.0R, 1.7805395389288892R, False, 0.001R)
        Dim HomeToolBarButton1 As devDept.Eyeshot.HomeToolBarButton = New devDept.Eyeshot.HomeToolBarButton("Home", devDept.Eyeshot.ToolBarButton.styleType.DropDownButton, True, True)
        Dim MagnifyingGlassToolBarButton1 As devDept.Eyeshot.MagnifyingGlassToolBarButton = New devDept.Eyeshot.MagnifyingGlassToolBarButton("Magnifying Glass", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim ZoomWindowToolBarButton1 As devDept.Eyeshot.ZoomWindowToolBarButton = New devDept.Eyeshot.ZoomWindowToolBarButton("Zoom Window", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim ZoomToolBarButton1 As devDept.Eyeshot.ZoomToolBarButton = New devDept.Eyeshot.ZoomToolBarButton("Zoom", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim PanToolBarButton1 As devDept.Eyeshot.PanToolBarButton = New devDept.Eyeshot.PanToolBarButton("Pan", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim RotateToolBarButton1 As devDept.Eyeshot.RotateToolBarButton = New devDept.Eyeshot.RotateToolBarButton("Rotate", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim ZoomFitToolBarButton1 As devDept.Eyeshot.ZoomFitToolBarButton = New devDept.Eyeshot.ZoomFitToolBarButton("Zoom Fit", devDept.Eyeshot.ToolBarButton.styleType.DropDownButton, True, True)
        Dim ToolBar1 As devDept.Eyeshot.ToolBar = New devDept.Eyeshot.ToolBar(devDept.Eyeshot.ToolBar.positionType.Left, True, New devDept.Eyeshot.ToolBarButton() {HomeToolBarButton1, MagnifyingGlassToolBarButton1, ZoomWindowToolBarButton1, ZoomToolBarButton1, PanToolBarButton1, RotateToolBarButton1, ZoomFitToolBarButton1})
        Dim RotateSettings1 As devDept.Eyeshot.RotateSettings = New devDept.Eyeshot.RotateSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.None), 10.0R, True, 1.0R, devDept.Eyeshot.rotationType.Trackball, devDept.Eyeshot.rotationCenterType.FitOnAll, New devDept.Geometry.Point3D(0.0R, 0.0R, 0.0R), False)
        Dim ZoomSettings1 As devDept.Eyeshot.ZoomSettings = New devDept.Eyeshot.ZoomSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Shift), 25, True, devDept.Eyeshot.zoomStyleType.MiddleMouseButton, False, 1.0R, System.Drawing.Color.DeepSkyBlue, devDept.Eyeshot.Camera.perspectiveFitType.ToAll, False, 10, True)
        Dim PanSettings1 As devDept.Eyeshot.PanSettings = New devDept.Eyeshot.PanSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Ctrl), 25, True)
        Dim NavigationSettings1 As devDept.Eyeshot.NavigationSettings = New devDept.Eyeshot.NavigationSettings(devDept.Eyeshot.Camera.navigationType.Examine, New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Left, devDept.Eyeshot.modifierKeys.None), New devDept.Geometry.Point3D(-1000.0R, -1000.0R, -1000.0R), New devDept.Geometry.Point3D(1000.0R, 1000.0R, 1000.0R), 8.0R, 50.0R, 50.0R)
        Dim SavedViewsManager1 As devDept.Eyeshot.Viewport.SavedViewsManager = New devDept.Eyeshot.Viewport.SavedViewsManager(8)
        Dim Viewport3 As devDept.Eyeshot.Viewport = New devDept.Eyeshot.Viewport(New System.Drawing.Point(0, 0), New System.Drawing.Size(613, 293), BackgroundSettings1, Camera1, New devDept.Eyeshot.ToolBar() {ToolBar1}, devDept.Eyeshot.displayType.Rendered, True, False, False, False, New devDept.Eyeshot.Grid(-1) {}, False, RotateSettings1, ZoomSettings1, PanSettings1, NavigationSettings1, SavedViewsManager1, devDept.Eyeshot.viewType.Trimetric)
        Dim CoordinateSystemIcon3 As devDept.Eyeshot.CoordinateSystemIcon = New devDept.Eyeshot.CoordinateSystemIcon(System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue, "Origin", "X", "Y", "Z", False, devDept.Eyeshot.coordinateSystemPositionType.BottomLeft, 37, False)
        Dim OriginSymbol3 As devDept.Eyeshot.OriginSymbol = New devDept.Eyeshot.OriginSymbol(10, devDept.Eyeshot.originSymbolStyleType.Circle, System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue, "Origin", "X", "Y", "Z", True, Nothing, False)
        Dim ViewCubeIcon1 As devDept.Eyeshot.ViewCubeIcon = New devDept.Eyeshot.ViewCubeIcon(devDept.Eyeshot.coordinateSystemPositionType.TopRight, True, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(69, Byte), Integer), CType(CType(0, Byte), Integer)), True, "FRONT", "BACK", "LEFT", "RIGHT", "TOP", "BOTTOM", System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), "S"c, "N"c, "W"c, "E"c, True, System.Drawing.Color.White, System.Drawing.Color.Black, 120, True, True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False)
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboHWType = New System.Windows.Forms.ComboBox()
        Me.btnCancelSaveHWInfo = New System.Windows.Forms.Button()
        Me.btnOKSaveHWInfo = New System.Windows.Forms.Button()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtPartNumber = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPositionalParam = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GridFileInfo = New System.Windows.Forms.DataGridView()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.ComboSearch = New System.Windows.Forms.ComboBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.BtnTreePreview = New System.Windows.Forms.Button()
        Me.BtnTreeOk = New System.Windows.Forms.Button()
        Me.BtnTreeCancel = New System.Windows.Forms.Button()
        Me.TreeLibrary = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.TabProperties = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.PanelBtn = New System.Windows.Forms.Panel()
        Me.BtnExportListToExcel = New System.Windows.Forms.Button()
        Me.CheckShowHWDrill = New System.Windows.Forms.RadioButton()
        Me.CheckShowHardware = New System.Windows.Forms.RadioButton()
        Me.CheckShowAll = New System.Windows.Forms.RadioButton()
        Me.btnUpdateAllPreviews = New System.Windows.Forms.Button()
        Me.btnRecreatePreview = New System.Windows.Forms.Button()
        Me.btnOpenHWElement = New System.Windows.Forms.Button()
        Me.BtnConfigHWPanel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnAddToScene = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ViewportLayout1 = New devDept.Eyeshot.ViewportLayout()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.PicturePreview = New System.Windows.Forms.PictureBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.LblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuTreeDeleteElm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteElementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.GridFileInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.TreeLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabProperties.SuspendLayout()
        Me.PanelBtn.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ViewportLayout1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicturePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.ContextMenuTreeDeleteElm.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Controls.Add(Me.ComboHWType)
        Me.UltraTabPageControl1.Controls.Add(Me.btnCancelSaveHWInfo)
        Me.UltraTabPageControl1.Controls.Add(Me.btnOKSaveHWInfo)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPrice)
        Me.UltraTabPageControl1.Controls.Add(Me.txtNotes)
        Me.UltraTabPageControl1.Controls.Add(Me.txtDescription)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPartNumber)
        Me.UltraTabPageControl1.Controls.Add(Me.Label4)
        Me.UltraTabPageControl1.Controls.Add(Me.Label11)
        Me.UltraTabPageControl1.Controls.Add(Me.Label3)
        Me.UltraTabPageControl1.Controls.Add(Me.Label2)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPositionalParam)
        Me.UltraTabPageControl1.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'ComboHWType
        '
        resources.ApplyResources(Me.ComboHWType, "ComboHWType")
        Me.ComboHWType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboHWType.FormattingEnabled = True
        Me.ComboHWType.Name = "ComboHWType"
        '
        'btnCancelSaveHWInfo
        '
        resources.ApplyResources(Me.btnCancelSaveHWInfo, "btnCancelSaveHWInfo")
        Me.btnCancelSaveHWInfo.BackColor = System.Drawing.Color.Transparent
        Me.btnCancelSaveHWInfo.FlatAppearance.BorderSize = 0
        Me.btnCancelSaveHWInfo.Image = My.Resources.cancel16
        Me.btnCancelSaveHWInfo.Name = "btnCancelSaveHWInfo"
        Me.btnCancelSaveHWInfo.TabStop = False
        Me.btnCancelSaveHWInfo.UseVisualStyleBackColor = False
        '
        'btnOKSaveHWInfo
        '
        resources.ApplyResources(Me.btnOKSaveHWInfo, "btnOKSaveHWInfo")
        Me.btnOKSaveHWInfo.BackColor = System.Drawing.Color.Transparent
        Me.btnOKSaveHWInfo.FlatAppearance.BorderSize = 0
        Me.btnOKSaveHWInfo.Image = My.Resources.accept
        Me.btnOKSaveHWInfo.Name = "btnOKSaveHWInfo"
        Me.btnOKSaveHWInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOKSaveHWInfo, resources.GetString("btnOKSaveHWInfo.ToolTip"))
        Me.btnOKSaveHWInfo.UseVisualStyleBackColor = False
        '
        'txtPrice
        '
        resources.ApplyResources(Me.txtPrice, "txtPrice")
        Me.txtPrice.Name = "txtPrice"
        '
        'txtNotes
        '
        resources.ApplyResources(Me.txtNotes, "txtNotes")
        Me.txtNotes.Name = "txtNotes"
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
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'txtPositionalParam
        '
        resources.ApplyResources(Me.txtPositionalParam, "txtPositionalParam")
        Me.txtPositionalParam.Name = "txtPositionalParam"
        '
        'Label12
        '
        Me.Label12.AutoEllipsis = True
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.GridFileInfo)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'GridFileInfo
        '
        resources.ApplyResources(Me.GridFileInfo, "GridFileInfo")
        Me.GridFileInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridFileInfo.Name = "GridFileInfo"
        '
        'SplitContainer
        '
        resources.ApplyResources(Me.SplitContainer, "SplitContainer")
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.ComboSearch)
        Me.SplitContainer.Panel1.Controls.Add(Me.btnSearch)
        Me.SplitContainer.Panel1.Controls.Add(Me.BtnTreePreview)
        Me.SplitContainer.Panel1.Controls.Add(Me.BtnTreeOk)
        Me.SplitContainer.Panel1.Controls.Add(Me.BtnTreeCancel)
        Me.SplitContainer.Panel1.Controls.Add(Me.TreeLibrary)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.TabProperties)
        Me.SplitContainer.Panel2.Controls.Add(Me.PanelBtn)
        Me.SplitContainer.Panel2.Controls.Add(Me.Panel2)
        '
        'ComboSearch
        '
        resources.ApplyResources(Me.ComboSearch, "ComboSearch")
        Me.ComboSearch.FormattingEnabled = True
        Me.ComboSearch.Name = "ComboSearch"
        '
        'btnSearch
        '
        resources.ApplyResources(Me.btnSearch, "btnSearch")
        Me.btnSearch.FlatAppearance.BorderSize = 0
        Me.btnSearch.Image = My.Resources.Search
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSearch, resources.GetString("btnSearch.ToolTip"))
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'BtnTreePreview
        '
        resources.ApplyResources(Me.BtnTreePreview, "BtnTreePreview")
        Me.BtnTreePreview.FlatAppearance.BorderSize = 0
        Me.BtnTreePreview.Image = My.Resources.preview_hw
        Me.BtnTreePreview.Name = "BtnTreePreview"
        Me.BtnTreePreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnTreePreview, resources.GetString("BtnTreePreview.ToolTip"))
        Me.BtnTreePreview.UseVisualStyleBackColor = True
        '
        'BtnTreeOk
        '
        Me.BtnTreeOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.BtnTreeOk, "BtnTreeOk")
        Me.BtnTreeOk.Name = "BtnTreeOk"
        Me.BtnTreeOk.TabStop = False
        Me.BtnTreeOk.UseVisualStyleBackColor = True
        '
        'BtnTreeCancel
        '
        Me.BtnTreeCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.BtnTreeCancel, "BtnTreeCancel")
        Me.BtnTreeCancel.Name = "BtnTreeCancel"
        Me.BtnTreeCancel.TabStop = False
        Me.BtnTreeCancel.UseVisualStyleBackColor = True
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
        Me.ImageListTree.ImageStream = CType(resources.GetObject("ImageListTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTree.Images.SetKeyName(0, "")
        Me.ImageListTree.Images.SetKeyName(1, "")
        Me.ImageListTree.Images.SetKeyName(2, "")
        Me.ImageListTree.Images.SetKeyName(3, "")
        '
        'TabProperties
        '
        resources.ApplyResources(Me.TabProperties, "TabProperties")
        Me.TabProperties.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabProperties.Controls.Add(Me.UltraTabPageControl1)
        Me.TabProperties.Controls.Add(Me.UltraTabPageControl2)
        Me.TabProperties.Name = "TabProperties"
        Me.TabProperties.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabProperties.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.RightTop
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab2.TabPage = Me.UltraTabPageControl2
        Me.TabProperties.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'PanelBtn
        '
        resources.ApplyResources(Me.PanelBtn, "PanelBtn")
        Me.PanelBtn.Controls.Add(Me.BtnExportListToExcel)
        Me.PanelBtn.Controls.Add(Me.CheckShowHWDrill)
        Me.PanelBtn.Controls.Add(Me.CheckShowHardware)
        Me.PanelBtn.Controls.Add(Me.CheckShowAll)
        Me.PanelBtn.Controls.Add(Me.btnUpdateAllPreviews)
        Me.PanelBtn.Controls.Add(Me.btnRecreatePreview)
        Me.PanelBtn.Controls.Add(Me.btnOpenHWElement)
        Me.PanelBtn.Controls.Add(Me.BtnConfigHWPanel)
        Me.PanelBtn.Controls.Add(Me.btnInfo)
        Me.PanelBtn.Controls.Add(Me.btnAddToScene)
        Me.PanelBtn.Controls.Add(Me.btnOk)
        Me.PanelBtn.Controls.Add(Me.btnCancel)
        Me.PanelBtn.Name = "PanelBtn"
        '
        'BtnExportListToExcel
        '
        Me.BtnExportListToExcel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.BtnExportListToExcel, "BtnExportListToExcel")
        Me.BtnExportListToExcel.Image = My.Resources.ExportToExcelHW
        Me.BtnExportListToExcel.Name = "BtnExportListToExcel"
        Me.BtnExportListToExcel.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnExportListToExcel, resources.GetString("BtnExportListToExcel.ToolTip"))
        Me.BtnExportListToExcel.UseVisualStyleBackColor = True
        '
        'CheckShowHWDrill
        '
        resources.ApplyResources(Me.CheckShowHWDrill, "CheckShowHWDrill")
        Me.CheckShowHWDrill.FlatAppearance.BorderSize = 0
        Me.CheckShowHWDrill.Image = My.Resources._04_view_HOLE
        Me.CheckShowHWDrill.Name = "CheckShowHWDrill"
        Me.ToolTip.SetToolTip(Me.CheckShowHWDrill, resources.GetString("CheckShowHWDrill.ToolTip"))
        Me.CheckShowHWDrill.UseVisualStyleBackColor = True
        '
        'CheckShowHardware
        '
        resources.ApplyResources(Me.CheckShowHardware, "CheckShowHardware")
        Me.CheckShowHardware.FlatAppearance.BorderSize = 0
        Me.CheckShowHardware.Image = My.Resources._03_view_HW
        Me.CheckShowHardware.Name = "CheckShowHardware"
        Me.ToolTip.SetToolTip(Me.CheckShowHardware, resources.GetString("CheckShowHardware.ToolTip"))
        Me.CheckShowHardware.UseVisualStyleBackColor = True
        '
        'CheckShowAll
        '
        resources.ApplyResources(Me.CheckShowAll, "CheckShowAll")
        Me.CheckShowAll.Checked = True
        Me.CheckShowAll.FlatAppearance.BorderSize = 0
        Me.CheckShowAll.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.CheckShowAll.Image = My.Resources._02_view_ALL
        Me.CheckShowAll.Name = "CheckShowAll"
        Me.CheckShowAll.TabStop = True
        Me.ToolTip.SetToolTip(Me.CheckShowAll, resources.GetString("CheckShowAll.ToolTip"))
        Me.CheckShowAll.UseVisualStyleBackColor = True
        '
        'btnUpdateAllPreviews
        '
        Me.btnUpdateAllPreviews.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnUpdateAllPreviews, "btnUpdateAllPreviews")
        Me.btnUpdateAllPreviews.Image = My.Resources._01a_Reload_3D_HW_All
        Me.btnUpdateAllPreviews.Name = "btnUpdateAllPreviews"
        Me.btnUpdateAllPreviews.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnUpdateAllPreviews, resources.GetString("btnUpdateAllPreviews.ToolTip"))
        Me.btnUpdateAllPreviews.UseVisualStyleBackColor = True
        '
        'btnRecreatePreview
        '
        Me.btnRecreatePreview.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnRecreatePreview, "btnRecreatePreview")
        Me.btnRecreatePreview.Image = My.Resources._01_Reload_3D_HW1
        Me.btnRecreatePreview.Name = "btnRecreatePreview"
        Me.btnRecreatePreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnRecreatePreview, resources.GetString("btnRecreatePreview.ToolTip"))
        Me.btnRecreatePreview.UseVisualStyleBackColor = True
        '
        'btnOpenHWElement
        '
        resources.ApplyResources(Me.btnOpenHWElement, "btnOpenHWElement")
        Me.btnOpenHWElement.FlatAppearance.BorderSize = 0
        Me.btnOpenHWElement.Image = My.Resources.OpenHW
        Me.btnOpenHWElement.Name = "btnOpenHWElement"
        Me.btnOpenHWElement.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOpenHWElement, resources.GetString("btnOpenHWElement.ToolTip"))
        Me.btnOpenHWElement.UseVisualStyleBackColor = True
        '
        'BtnConfigHWPanel
        '
        resources.ApplyResources(Me.BtnConfigHWPanel, "BtnConfigHWPanel")
        Me.BtnConfigHWPanel.FlatAppearance.BorderSize = 0
        Me.BtnConfigHWPanel.Image = My.Resources.ConfigHWPanels
        Me.BtnConfigHWPanel.Name = "BtnConfigHWPanel"
        Me.BtnConfigHWPanel.TabStop = False
        Me.ToolTip.SetToolTip(Me.BtnConfigHWPanel, resources.GetString("BtnConfigHWPanel.ToolTip"))
        Me.BtnConfigHWPanel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnAddToScene
        '
        resources.ApplyResources(Me.btnAddToScene, "btnAddToScene")
        Me.btnAddToScene.FlatAppearance.BorderSize = 0
        Me.btnAddToScene.Image = My.Resources.Import_3D
        Me.btnAddToScene.Name = "btnAddToScene"
        Me.btnAddToScene.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnAddToScene, resources.GetString("btnAddToScene.ToolTip"))
        Me.btnAddToScene.UseVisualStyleBackColor = True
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
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = My.Resources.OKEWL
        Me.Panel2.Controls.Add(Me.ViewportLayout1)
        Me.Panel2.Controls.Add(Me.lblName)
        Me.Panel2.Controls.Add(Me.lblCopyright)
        Me.Panel2.Controls.Add(Me.PicturePreview)
        Me.Panel2.Name = "Panel2"
        '
        'ViewportLayout1
        '
        resources.ApplyResources(Me.ViewportLayout1, "ViewportLayout1")
        Me.ViewportLayout1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ViewportLayout1.FastZPR = False
        Me.ViewportLayout1.Name = "ViewportLayout1"
        Me.ViewportLayout1.ProgressBar = ProgressBar1
        CoordinateSystemIcon3.LabelFont = New System.Drawing.Font("Tahoma", 8.25!)
        Viewport3.CoordinateSystemIcon = CoordinateSystemIcon3
        Viewport3.Legends = New devDept.Eyeshot.Legend(-1) {}
        OriginSymbol3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Viewport3.OriginSymbol = OriginSymbol3
        ViewCubeIcon1.Font = Nothing
        ViewCubeIcon1.InitialRotation = New devDept.Geometry.Quaternion(0.0R, 0.0R, 0.0R, 1.0R)
        Viewport3.ViewCubeIcon = ViewCubeIcon1
        Me.ViewportLayout1.Viewports.Add(Viewport3)
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblCopyright
        '
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.Name = "lblCopyright"
        '
        'PicturePreview
        '
        resources.ApplyResources(Me.PicturePreview, "PicturePreview")
        Me.PicturePreview.Name = "PicturePreview"
        Me.PicturePreview.TabStop = False
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LblStatus})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'LblStatus
        '
        resources.ApplyResources(Me.LblStatus, "LblStatus")
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Spring = True
        '
        'ContextMenuTreeDeleteElm
        '
        Me.ContextMenuTreeDeleteElm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteElementToolStripMenuItem})
        Me.ContextMenuTreeDeleteElm.Name = "ContextMenuTreeDeleteElm"
        resources.ApplyResources(Me.ContextMenuTreeDeleteElm, "ContextMenuTreeDeleteElm")
        '
        'DeleteElementToolStripMenuItem
        '
        Me.DeleteElementToolStripMenuItem.Image = My.Resources.cross
        Me.DeleteElementToolStripMenuItem.Name = "DeleteElementToolStripMenuItem"
        resources.ApplyResources(Me.DeleteElementToolStripMenuItem, "DeleteElementToolStripMenuItem")
        '
        'dlgHWLibraryMgr
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWLibraryMgr"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.GridFileInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.TreeLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabProperties.ResumeLayout(False)
        Me.PanelBtn.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.ViewportLayout1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicturePreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ContextMenuTreeDeleteElm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents LblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TreeLibrary As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents TabProperties As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents PanelBtn As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents txtPositionalParam As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GridFileInfo As System.Windows.Forms.DataGridView
    Friend WithEvents btnAddToScene As System.Windows.Forms.Button
    Friend WithEvents BtnConfigHWPanel As System.Windows.Forms.Button
    Friend WithEvents btnOpenHWElement As System.Windows.Forms.Button
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents ViewportLayout1 As devDept.Eyeshot.ViewportLayout
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnRecreatePreview As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnUpdateAllPreviews As System.Windows.Forms.Button
    Friend WithEvents CheckShowAll As System.Windows.Forms.RadioButton
    Friend WithEvents CheckShowHWDrill As System.Windows.Forms.RadioButton
    Friend WithEvents CheckShowHardware As System.Windows.Forms.RadioButton
    Friend WithEvents BtnTreePreview As System.Windows.Forms.Button
    Friend WithEvents BtnTreeOk As System.Windows.Forms.Button
    Friend WithEvents BtnTreeCancel As System.Windows.Forms.Button
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtPartNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancelSaveHWInfo As System.Windows.Forms.Button
    Friend WithEvents btnOKSaveHWInfo As System.Windows.Forms.Button
    Friend WithEvents ComboSearch As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboHWType As System.Windows.Forms.ComboBox
    Friend WithEvents PicturePreview As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuTreeDeleteElm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteElementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnExportListToExcel As System.Windows.Forms.Button
End Class
