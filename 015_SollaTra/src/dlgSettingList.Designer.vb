<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSettingList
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettingList))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Me.PanelData = New System.Windows.Forms.Panel()
        Me.txtStep = New System.Windows.Forms.TextBox()
        Me.txtMode = New System.Windows.Forms.TextBox()
        Me.btnDeleteEntry = New System.Windows.Forms.Button()
        Me.ToggleOptimize = New System.Windows.Forms.CheckBox()
        Me.txtN = New System.Windows.Forms.TextBox()
        Me.txtD1 = New System.Windows.Forms.TextBox()
        Me.txtD0 = New System.Windows.Forms.TextBox()
        Me.lblN = New System.Windows.Forms.Label()
        Me.lblD1 = New System.Windows.Forms.Label()
        Me.lblP = New System.Windows.Forms.Label()
        Me.lblElements = New System.Windows.Forms.Label()
        Me.lblD0 = New System.Windows.Forms.Label()
        Me.lblEndDist = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.lblStartDist = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TreeLibrary = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.LblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelData.SuspendLayout()
        CType(Me.TreeLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelData
        '
        resources.ApplyResources(Me.PanelData, "PanelData")
        Me.PanelData.Controls.Add(Me.txtStep)
        Me.PanelData.Controls.Add(Me.txtMode)
        Me.PanelData.Controls.Add(Me.btnDeleteEntry)
        Me.PanelData.Controls.Add(Me.ToggleOptimize)
        Me.PanelData.Controls.Add(Me.txtN)
        Me.PanelData.Controls.Add(Me.txtD1)
        Me.PanelData.Controls.Add(Me.txtD0)
        Me.PanelData.Controls.Add(Me.lblN)
        Me.PanelData.Controls.Add(Me.lblD1)
        Me.PanelData.Controls.Add(Me.lblP)
        Me.PanelData.Controls.Add(Me.lblElements)
        Me.PanelData.Controls.Add(Me.lblD0)
        Me.PanelData.Controls.Add(Me.lblEndDist)
        Me.PanelData.Controls.Add(Me.Label1)
        Me.PanelData.Controls.Add(Me.lblStep)
        Me.PanelData.Controls.Add(Me.lblStartDist)
        Me.PanelData.Controls.Add(Me.Label5)
        Me.PanelData.Name = "PanelData"
        '
        'txtStep
        '
        resources.ApplyResources(Me.txtStep, "txtStep")
        Me.txtStep.Name = "txtStep"
        Me.txtStep.ReadOnly = True
        Me.txtStep.TabStop = False
        '
        'txtMode
        '
        resources.ApplyResources(Me.txtMode, "txtMode")
        Me.txtMode.Name = "txtMode"
        Me.txtMode.ReadOnly = True
        Me.txtMode.TabStop = False
        '
        'btnDeleteEntry
        '
        resources.ApplyResources(Me.btnDeleteEntry, "btnDeleteEntry")
        Me.btnDeleteEntry.FlatAppearance.BorderSize = 0
        Me.btnDeleteEntry.Name = "btnDeleteEntry"
        Me.btnDeleteEntry.TabStop = False
        Me.btnDeleteEntry.UseVisualStyleBackColor = True
        '
        'ToggleOptimize
        '
        resources.ApplyResources(Me.ToggleOptimize, "ToggleOptimize")
        Me.ToggleOptimize.Name = "ToggleOptimize"
        Me.ToggleOptimize.TabStop = False
        Me.ToggleOptimize.UseVisualStyleBackColor = True
        '
        'txtN
        '
        resources.ApplyResources(Me.txtN, "txtN")
        Me.txtN.Name = "txtN"
        Me.txtN.ReadOnly = True
        Me.txtN.TabStop = False
        '
        'txtD1
        '
        resources.ApplyResources(Me.txtD1, "txtD1")
        Me.txtD1.Name = "txtD1"
        Me.txtD1.ReadOnly = True
        Me.txtD1.TabStop = False
        '
        'txtD0
        '
        resources.ApplyResources(Me.txtD0, "txtD0")
        Me.txtD0.Name = "txtD0"
        Me.txtD0.ReadOnly = True
        Me.txtD0.TabStop = False
        '
        'lblN
        '
        resources.ApplyResources(Me.lblN, "lblN")
        Me.lblN.Name = "lblN"
        '
        'lblD1
        '
        resources.ApplyResources(Me.lblD1, "lblD1")
        Me.lblD1.Name = "lblD1"
        '
        'lblP
        '
        resources.ApplyResources(Me.lblP, "lblP")
        Me.lblP.Name = "lblP"
        '
        'lblElements
        '
        resources.ApplyResources(Me.lblElements, "lblElements")
        Me.lblElements.Name = "lblElements"
        '
        'lblD0
        '
        resources.ApplyResources(Me.lblD0, "lblD0")
        Me.lblD0.Name = "lblD0"
        '
        'lblEndDist
        '
        resources.ApplyResources(Me.lblEndDist, "lblEndDist")
        Me.lblEndDist.Name = "lblEndDist"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.lblStep.Name = "lblStep"
        '
        'lblStartDist
        '
        resources.ApplyResources(Me.lblStartDist, "lblStartDist")
        Me.lblStartDist.Name = "lblStartDist"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TreeLibrary
        '
        resources.ApplyResources(Me.TreeLibrary, "TreeLibrary")
        Me.TreeLibrary.HideSelection = False
        Me.TreeLibrary.ImageList = Me.ImageListTree
        Me.TreeLibrary.Indent = 15
        Me.TreeLibrary.Name = "TreeLibrary"
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[True]
        Override1.Sort = Infragistics.Win.UltraWinTree.SortType.None
        Me.TreeLibrary.Override = Override1
        Me.TreeLibrary.ShowRootLines = False
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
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
        'dlgSettingList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelData)
        Me.Controls.Add(Me.TreeLibrary)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSettingList"
        Me.PanelData.ResumeLayout(False)
        Me.PanelData.PerformLayout()
        CType(Me.TreeLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelData As System.Windows.Forms.Panel
    Friend WithEvents txtStep As System.Windows.Forms.TextBox
    Friend WithEvents txtMode As System.Windows.Forms.TextBox
    Friend WithEvents btnDeleteEntry As System.Windows.Forms.Button
    Friend WithEvents ToggleOptimize As System.Windows.Forms.CheckBox
    Friend WithEvents txtN As System.Windows.Forms.TextBox
    Friend WithEvents txtD1 As System.Windows.Forms.TextBox
    Friend WithEvents txtD0 As System.Windows.Forms.TextBox
    Friend WithEvents lblN As System.Windows.Forms.Label
    Friend WithEvents lblD1 As System.Windows.Forms.Label
    Friend WithEvents lblP As System.Windows.Forms.Label
    Friend WithEvents lblElements As System.Windows.Forms.Label
    Friend WithEvents lblD0 As System.Windows.Forms.Label
    Friend WithEvents lblEndDist As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents lblStartDist As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TreeLibrary As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents LblStatus As ToolStripStatusLabel
    Friend WithEvents ImageListTree As ImageList
End Class
