Partial Class dlgExportQCAM
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExportQCAM))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtStrokeBsplines = New System.Windows.Forms.TextBox
        Me.ToggleExportSTEP = New System.Windows.Forms.CheckBox
        Me.ToggleExportIGES = New System.Windows.Forms.CheckBox
        Me.ToggleExportACIS = New System.Windows.Forms.CheckBox
        Me.ToggleExportParasolid = New System.Windows.Forms.CheckBox
        Me.ToggleExportPanelImage = New System.Windows.Forms.CheckBox
        Me.ToggleExportImgAssembly = New System.Windows.Forms.CheckBox
        Me.btnExport = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboExportMode = New System.Windows.Forms.ComboBox
        Me.ToggleFileAsPartNumber = New System.Windows.Forms.CheckBox
        Me.ToggleEraseFolder = New System.Windows.Forms.CheckBox
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.txtDir = New System.Windows.Forms.TextBox
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel
        Me.ToggleUnlockPN = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.BtnBrowseImg = New System.Windows.Forms.Button
        Me.txtDirImg = New System.Windows.Forms.TextBox
        Me.ToggleMarkByCabinet = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckLeaveUnchangedFloating = New System.Windows.Forms.RadioButton
        Me.CheckRenameFloating = New System.Windows.Forms.RadioButton
        Me.CheckDeleteFloating = New System.Windows.Forms.RadioButton
        Me.ToggleUpdateHolesBeforeExport = New System.Windows.Forms.CheckBox
        Me.ToggleMarkElements = New System.Windows.Forms.CheckBox
        Me.ToggleUpdateHWBeforeExport = New System.Windows.Forms.CheckBox
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraPanel2 = New Infragistics.Win.Misc.UltraPanel
        Me.txtDate = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtClient = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtCodeClient = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtCodeProduction = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtPrjDescription = New System.Windows.Forms.TextBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.txtAuthor = New System.Windows.Forms.TextBox
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.txtRevision = New System.Windows.Forms.TextBox
        Me.txtProject = New System.Windows.Forms.TextBox
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.tsStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeList = New Infragistics.Win.UltraWinTree.UltraTree
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.TabMain = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.TabShared = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraPanel2.ClientArea.SuspendLayout()
        Me.UltraPanel2.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        CType(Me.TreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl1.Controls.Add(Me.btnExport)
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPanel1)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.txtStrokeBsplines)
        Me.GroupBox2.Controls.Add(Me.ToggleExportSTEP)
        Me.GroupBox2.Controls.Add(Me.ToggleExportIGES)
        Me.GroupBox2.Controls.Add(Me.ToggleExportACIS)
        Me.GroupBox2.Controls.Add(Me.ToggleExportParasolid)
        Me.GroupBox2.Controls.Add(Me.ToggleExportPanelImage)
        Me.GroupBox2.Controls.Add(Me.ToggleExportImgAssembly)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'txtStrokeBsplines
        '
        resources.ApplyResources(Me.txtStrokeBsplines, "txtStrokeBsplines")
        Me.txtStrokeBsplines.Name = "txtStrokeBsplines"
        '
        'ToggleExportSTEP
        '
        resources.ApplyResources(Me.ToggleExportSTEP, "ToggleExportSTEP")
        Me.ToggleExportSTEP.Name = "ToggleExportSTEP"
        Me.ToggleExportSTEP.UseVisualStyleBackColor = True
        '
        'ToggleExportIGES
        '
        resources.ApplyResources(Me.ToggleExportIGES, "ToggleExportIGES")
        Me.ToggleExportIGES.Name = "ToggleExportIGES"
        Me.ToggleExportIGES.UseVisualStyleBackColor = True
        '
        'ToggleExportACIS
        '
        resources.ApplyResources(Me.ToggleExportACIS, "ToggleExportACIS")
        Me.ToggleExportACIS.Name = "ToggleExportACIS"
        Me.ToggleExportACIS.UseVisualStyleBackColor = True
        '
        'ToggleExportParasolid
        '
        resources.ApplyResources(Me.ToggleExportParasolid, "ToggleExportParasolid")
        Me.ToggleExportParasolid.Name = "ToggleExportParasolid"
        Me.ToggleExportParasolid.UseVisualStyleBackColor = True
        '
        'ToggleExportPanelImage
        '
        resources.ApplyResources(Me.ToggleExportPanelImage, "ToggleExportPanelImage")
        Me.ToggleExportPanelImage.Name = "ToggleExportPanelImage"
        Me.ToggleExportPanelImage.UseVisualStyleBackColor = True
        '
        'ToggleExportImgAssembly
        '
        resources.ApplyResources(Me.ToggleExportImgAssembly, "ToggleExportImgAssembly")
        Me.ToggleExportImgAssembly.Name = "ToggleExportImgAssembly"
        Me.ToggleExportImgAssembly.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Image = My.Resources.Resources._020_export_Qcam
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.ComboExportMode)
        Me.GroupBox4.Controls.Add(Me.ToggleFileAsPartNumber)
        Me.GroupBox4.Controls.Add(Me.ToggleEraseFolder)
        Me.GroupBox4.Controls.Add(Me.BtnBrowse)
        Me.GroupBox4.Controls.Add(Me.txtDir)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ComboExportMode
        '
        Me.ComboExportMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboExportMode.FormattingEnabled = True
        Me.ComboExportMode.Items.AddRange(New Object() {resources.GetString("ComboExportMode.Items"), resources.GetString("ComboExportMode.Items1"), resources.GetString("ComboExportMode.Items2")})
        resources.ApplyResources(Me.ComboExportMode, "ComboExportMode")
        Me.ComboExportMode.Name = "ComboExportMode"
        '
        'ToggleFileAsPartNumber
        '
        resources.ApplyResources(Me.ToggleFileAsPartNumber, "ToggleFileAsPartNumber")
        Me.ToggleFileAsPartNumber.Name = "ToggleFileAsPartNumber"
        Me.ToggleFileAsPartNumber.UseVisualStyleBackColor = True
        '
        'ToggleEraseFolder
        '
        resources.ApplyResources(Me.ToggleEraseFolder, "ToggleEraseFolder")
        Me.ToggleEraseFolder.Name = "ToggleEraseFolder"
        Me.ToggleEraseFolder.UseVisualStyleBackColor = True
        '
        'BtnBrowse
        '
        resources.ApplyResources(Me.BtnBrowse, "BtnBrowse")
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'txtDir
        '
        resources.ApplyResources(Me.txtDir, "txtDir")
        Me.txtDir.Name = "txtDir"
        '
        'UltraPanel1
        '
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ToggleUnlockPN)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.GroupBox3)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ToggleMarkByCabinet)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.GroupBox1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ToggleUpdateHolesBeforeExport)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ToggleMarkElements)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ToggleUpdateHWBeforeExport)
        resources.ApplyResources(Me.UltraPanel1, "UltraPanel1")
        Me.UltraPanel1.Name = "UltraPanel1"
        '
        'ToggleUnlockPN
        '
        resources.ApplyResources(Me.ToggleUnlockPN, "ToggleUnlockPN")
        Me.ToggleUnlockPN.Name = "ToggleUnlockPN"
        Me.ToggleUnlockPN.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnBrowseImg)
        Me.GroupBox3.Controls.Add(Me.txtDirImg)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'BtnBrowseImg
        '
        resources.ApplyResources(Me.BtnBrowseImg, "BtnBrowseImg")
        Me.BtnBrowseImg.Name = "BtnBrowseImg"
        Me.BtnBrowseImg.UseVisualStyleBackColor = True
        '
        'txtDirImg
        '
        resources.ApplyResources(Me.txtDirImg, "txtDirImg")
        Me.txtDirImg.Name = "txtDirImg"
        '
        'ToggleMarkByCabinet
        '
        resources.ApplyResources(Me.ToggleMarkByCabinet, "ToggleMarkByCabinet")
        Me.ToggleMarkByCabinet.Name = "ToggleMarkByCabinet"
        Me.ToggleMarkByCabinet.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckLeaveUnchangedFloating)
        Me.GroupBox1.Controls.Add(Me.CheckRenameFloating)
        Me.GroupBox1.Controls.Add(Me.CheckDeleteFloating)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'CheckLeaveUnchangedFloating
        '
        resources.ApplyResources(Me.CheckLeaveUnchangedFloating, "CheckLeaveUnchangedFloating")
        Me.CheckLeaveUnchangedFloating.Name = "CheckLeaveUnchangedFloating"
        Me.CheckLeaveUnchangedFloating.TabStop = True
        Me.CheckLeaveUnchangedFloating.UseVisualStyleBackColor = True
        '
        'CheckRenameFloating
        '
        resources.ApplyResources(Me.CheckRenameFloating, "CheckRenameFloating")
        Me.CheckRenameFloating.Name = "CheckRenameFloating"
        Me.CheckRenameFloating.TabStop = True
        Me.CheckRenameFloating.UseVisualStyleBackColor = True
        '
        'CheckDeleteFloating
        '
        resources.ApplyResources(Me.CheckDeleteFloating, "CheckDeleteFloating")
        Me.CheckDeleteFloating.Name = "CheckDeleteFloating"
        Me.CheckDeleteFloating.TabStop = True
        Me.CheckDeleteFloating.UseVisualStyleBackColor = True
        '
        'ToggleUpdateHolesBeforeExport
        '
        resources.ApplyResources(Me.ToggleUpdateHolesBeforeExport, "ToggleUpdateHolesBeforeExport")
        Me.ToggleUpdateHolesBeforeExport.Name = "ToggleUpdateHolesBeforeExport"
        Me.ToggleUpdateHolesBeforeExport.UseVisualStyleBackColor = True
        '
        'ToggleMarkElements
        '
        resources.ApplyResources(Me.ToggleMarkElements, "ToggleMarkElements")
        Me.ToggleMarkElements.Name = "ToggleMarkElements"
        Me.ToggleMarkElements.UseVisualStyleBackColor = True
        '
        'ToggleUpdateHWBeforeExport
        '
        resources.ApplyResources(Me.ToggleUpdateHWBeforeExport, "ToggleUpdateHWBeforeExport")
        Me.ToggleUpdateHWBeforeExport.Name = "ToggleUpdateHWBeforeExport"
        Me.ToggleUpdateHWBeforeExport.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.UltraPanel2)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'UltraPanel2
        '
        '
        'UltraPanel2.ClientArea
        '
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtDate)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label13)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtClient)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label12)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtCodeClient)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label11)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtCodeProduction)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label10)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtPrjDescription)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtState)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtAuthor)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtVersion)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtRevision)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtProject)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.txtTitle)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label9)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label8)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label7)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label6)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label5)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label4)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.UltraPanel2, "UltraPanel2")
        Me.UltraPanel2.Name = "UltraPanel2"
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
        'txtPrjDescription
        '
        resources.ApplyResources(Me.txtPrjDescription, "txtPrjDescription")
        Me.txtPrjDescription.Name = "txtPrjDescription"
        '
        'txtState
        '
        resources.ApplyResources(Me.txtState, "txtState")
        Me.txtState.Name = "txtState"
        '
        'txtAuthor
        '
        resources.ApplyResources(Me.txtAuthor, "txtAuthor")
        Me.txtAuthor.Name = "txtAuthor"
        '
        'txtVersion
        '
        resources.ApplyResources(Me.txtVersion, "txtVersion")
        Me.txtVersion.Name = "txtVersion"
        '
        'txtRevision
        '
        resources.ApplyResources(Me.txtRevision, "txtRevision")
        Me.txtRevision.Name = "txtRevision"
        '
        'txtProject
        '
        resources.ApplyResources(Me.txtProject, "txtProject")
        Me.txtProject.Name = "txtProject"
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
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
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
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
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'TreeList
        '
        resources.ApplyResources(Me.TreeList, "TreeList")
        Me.TreeList.HideSelection = False
        Me.TreeList.ImageList = Me.ImageListTree
        Me.TreeList.Name = "TreeList"
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        Me.TreeList.Override = Override1
        '
        'TabMain
        '
        resources.ApplyResources(Me.TabMain, "TabMain")
        Me.TabMain.Controls.Add(Me.TabShared)
        Me.TabMain.Controls.Add(Me.UltraTabPageControl1)
        Me.TabMain.Controls.Add(Me.UltraTabPageControl2)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SharedControlsPage = Me.TabShared
        Me.TabMain.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.BottomLeft
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        Me.TabMain.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'TabShared
        '
        resources.ApplyResources(Me.TabShared, "TabShared")
        Me.TabShared.Name = "TabShared"
        '
        'dlgExportQCAM
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabMain)
        Me.Controls.Add(Me.TreeList)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExportQCAM"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.PerformLayout()
        Me.UltraPanel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraPanel2.ClientArea.ResumeLayout(False)
        Me.UltraPanel2.ClientArea.PerformLayout()
        Me.UltraPanel2.ResumeLayout(False)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.TreeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents TreeList As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents tsStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabMain As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents TabShared As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl

End Class
