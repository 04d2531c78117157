<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgListHWOnPanel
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgListHWOnPanel))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Me.TreeHW = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnUnSuppress = New System.Windows.Forms.Button()
        Me.btnSuppress = New System.Windows.Forms.Button()
        CType(Me.TreeHW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeHW
        '
        resources.ApplyResources(Me.TreeHW, "TreeHW")
        Me.TreeHW.HideSelection = False
        Me.TreeHW.Name = "TreeHW"
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.[Single]
        Me.TreeHW.Override = Override1
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnUnSuppress)
        Me.Panel1.Controls.Add(Me.btnSuppress)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'btnUnSuppress
        '
        Me.btnUnSuppress.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnUnSuppress, "btnUnSuppress")
        Me.btnUnSuppress.Image = My.Resources.Resources.Show
        Me.btnUnSuppress.Name = "btnUnSuppress"
        Me.btnUnSuppress.UseVisualStyleBackColor = True
        '
        'btnSuppress
        '
        Me.btnSuppress.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnSuppress, "btnSuppress")
        Me.btnSuppress.Image = My.Resources.Resources.Hide
        Me.btnSuppress.Name = "btnSuppress"
        Me.btnSuppress.UseVisualStyleBackColor = True
        '
        'dlgListHWOnPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeHW)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgListHWOnPanel"
        CType(Me.TreeHW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TreeHW As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSuppress As System.Windows.Forms.Button
    Friend WithEvents btnUnSuppress As System.Windows.Forms.Button
End Class
