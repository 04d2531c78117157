<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMaterialMgr
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GridPanels = New System.Windows.Forms.DataGridView()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.cboCategory = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.cboMaterial = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cboType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.GridPanels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridPanels
        '
        Me.GridPanels.AllowUserToAddRows = False
        Me.GridPanels.AllowUserToDeleteRows = False
        Me.GridPanels.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridPanels.Location = New System.Drawing.Point(12, 12)
        Me.GridPanels.Name = "GridPanels"
        Me.GridPanels.ReadOnly = True
        Me.GridPanels.RowHeadersVisible = False
        Me.GridPanels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridPanels.Size = New System.Drawing.Size(536, 260)
        Me.GridPanels.TabIndex = 0
        '
        'lblCategory
        '
        Me.lblCategory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCategory.Location = New System.Drawing.Point(12, 285)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(90, 20)
        Me.lblCategory.Text = "Category"
        '
        'cboCategory
        '
        Me.cboCategory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCategory.Location = New System.Drawing.Point(108, 282)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(250, 21)
        Me.cboCategory.TabIndex = 1
        '
        'lblMaterial
        '
        Me.lblMaterial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMaterial.Location = New System.Drawing.Point(12, 312)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.Size = New System.Drawing.Size(90, 20)
        Me.lblMaterial.Text = "Material"
        '
        'cboMaterial
        '
        Me.cboMaterial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboMaterial.Location = New System.Drawing.Point(108, 309)
        Me.cboMaterial.Name = "cboMaterial"
        Me.cboMaterial.Size = New System.Drawing.Size(250, 21)
        Me.cboMaterial.TabIndex = 2
        '
        'lblType
        '
        Me.lblType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblType.Location = New System.Drawing.Point(12, 339)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(90, 20)
        Me.lblType.Text = "Type"
        '
        'cboType
        '
        Me.cboType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboType.Location = New System.Drawing.Point(108, 336)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(250, 21)
        Me.cboType.TabIndex = 3
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(380, 380)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(80, 26)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(468, 380)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 26)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'dlgMaterialMgr
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(560, 418)
        Me.Controls.Add(Me.GridPanels)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.cboCategory)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.cboMaterial)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMaterialMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Material manager"
        CType(Me.GridPanels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GridPanels As System.Windows.Forms.DataGridView
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents cboMaterial As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
