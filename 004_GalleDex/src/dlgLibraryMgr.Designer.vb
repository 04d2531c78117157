<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLibraryMgr
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.TreeLibrary = New System.Windows.Forms.TreeView()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripLibrary = New System.Windows.Forms.ToolStrip()
        Me.btnAddToScene = New System.Windows.Forms.ToolStripButton()
        Me.btnOpenElement = New System.Windows.Forms.ToolStripButton()
        Me.btnRecreatePreview = New System.Windows.Forms.ToolStripButton()
        Me.btnUpdateAllPreviews = New System.Windows.Forms.ToolStripButton()
        Me.ViewportLayout1 = New devDept.Eyeshot.ViewportLayout()
        Me.TabProperties = New System.Windows.Forms.TabControl()
        Me.TabFileInfo = New System.Windows.Forms.TabPage()
        Me.GridFileInfo = New System.Windows.Forms.DataGridView()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.ToolStripLibrary.SuspendLayout()
        Me.TabProperties.SuspendLayout()
        Me.TabFileInfo.SuspendLayout()
        CType(Me.GridFileInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer.Name = "SplitContainer"
        Me.SplitContainer.Panel1.Controls.Add(Me.TreeLibrary)
        Me.SplitContainer.Panel2.Controls.Add(Me.ViewportLayout1)
        Me.SplitContainer.Panel2.Controls.Add(Me.TabProperties)
        Me.SplitContainer.Size = New System.Drawing.Size(784, 496)
        Me.SplitContainer.SplitterDistance = 300
        Me.SplitContainer.TabIndex = 0
        '
        'TreeLibrary
        '
        Me.TreeLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeLibrary.HideSelection = False
        Me.TreeLibrary.ImageList = Me.ImageListTree
        Me.TreeLibrary.Name = "TreeLibrary"
        Me.TreeLibrary.TabIndex = 0
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListTree.ImageSize = New System.Drawing.Size(16, 16)
        '
        'ToolStripLibrary
        '
        Me.ToolStripLibrary.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAddToScene, Me.btnOpenElement, Me.btnRecreatePreview, Me.btnUpdateAllPreviews})
        Me.ToolStripLibrary.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripLibrary.Name = "ToolStripLibrary"
        Me.ToolStripLibrary.Size = New System.Drawing.Size(784, 25)
        Me.ToolStripLibrary.TabIndex = 1
        '
        'btnAddToScene
        '
        Me.btnAddToScene.Name = "btnAddToScene"
        Me.btnAddToScene.Text = "Place in scene"
        '
        'btnOpenElement
        '
        Me.btnOpenElement.Name = "btnOpenElement"
        Me.btnOpenElement.Text = "Open"
        '
        'btnRecreatePreview
        '
        Me.btnRecreatePreview.Name = "btnRecreatePreview"
        Me.btnRecreatePreview.Text = "Recreate preview"
        '
        'btnUpdateAllPreviews
        '
        Me.btnUpdateAllPreviews.Name = "btnUpdateAllPreviews"
        Me.btnUpdateAllPreviews.Text = "Update all previews"
        '
        'ViewportLayout1
        '
        Me.ViewportLayout1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewportLayout1.Name = "ViewportLayout1"
        Me.ViewportLayout1.TabIndex = 1
        '
        'TabProperties
        '
        Me.TabProperties.Controls.Add(Me.TabFileInfo)
        Me.TabProperties.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabProperties.Name = "TabProperties"
        Me.TabProperties.Size = New System.Drawing.Size(480, 200)
        Me.TabProperties.TabIndex = 0
        '
        'TabFileInfo
        '
        Me.TabFileInfo.Controls.Add(Me.GridFileInfo)
        Me.TabFileInfo.Name = "TabFileInfo"
        Me.TabFileInfo.Text = "File Information"
        '
        'GridFileInfo
        '
        Me.GridFileInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridFileInfo.Name = "GridFileInfo"
        Me.GridFileInfo.TabIndex = 0
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.btnOk)
        Me.PanelButtons.Controls.Add(Me.btnCancel)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(784, 40)
        Me.PanelButtons.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(596, 6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(88, 28)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(690, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 28)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'dlgLibraryMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.ToolStripLibrary)
        Me.Controls.Add(Me.PanelButtons)
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "dlgLibraryMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Library"
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        Me.ToolStripLibrary.ResumeLayout(False)
        Me.ToolStripLibrary.PerformLayout()
        Me.TabProperties.ResumeLayout(False)
        Me.TabFileInfo.ResumeLayout(False)
        CType(Me.GridFileInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeLibrary As System.Windows.Forms.TreeView
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripLibrary As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAddToScene As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpenElement As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRecreatePreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUpdateAllPreviews As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewportLayout1 As devDept.Eyeshot.ViewportLayout
    Friend WithEvents TabProperties As System.Windows.Forms.TabControl
    Friend WithEvents TabFileInfo As System.Windows.Forms.TabPage
    Friend WithEvents GridFileInfo As System.Windows.Forms.DataGridView
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
