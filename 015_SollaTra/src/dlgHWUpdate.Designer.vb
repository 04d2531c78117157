<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHWUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHWUpdate))
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ToggleDisableDialog = New System.Windows.Forms.CheckBox()
        Me.CheckUpdateHW = New System.Windows.Forms.RadioButton()
        Me.CheckForceUpdateHW = New System.Windows.Forms.RadioButton()
        Me.CheckForceAndReloadHW = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToggleApplyDrill = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblDummy = New System.Windows.Forms.Label()
        Me.CheckUpdateBOM = New System.Windows.Forms.RadioButton()
        Me.CheckReloadSelection = New System.Windows.Forms.RadioButton()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMsg
        '
        resources.ApplyResources(Me.lblMsg, "lblMsg")
        Me.lblMsg.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.lblMsg.Name = "lblMsg"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.accept_32
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.cancel_32
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ToggleDisableDialog
        '
        resources.ApplyResources(Me.ToggleDisableDialog, "ToggleDisableDialog")
        Me.ToggleDisableDialog.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.ToggleDisableDialog.Name = "ToggleDisableDialog"
        Me.ToggleDisableDialog.UseVisualStyleBackColor = True
        '
        'CheckUpdateHW
        '
        resources.ApplyResources(Me.CheckUpdateHW, "CheckUpdateHW")
        Me.CheckUpdateHW.Checked = True
        Me.CheckUpdateHW.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.CheckUpdateHW.Name = "CheckUpdateHW"
        Me.CheckUpdateHW.TabStop = True
        Me.CheckUpdateHW.UseVisualStyleBackColor = True
        '
        'CheckForceUpdateHW
        '
        resources.ApplyResources(Me.CheckForceUpdateHW, "CheckForceUpdateHW")
        Me.CheckForceUpdateHW.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.CheckForceUpdateHW.Name = "CheckForceUpdateHW"
        Me.CheckForceUpdateHW.UseVisualStyleBackColor = True
        '
        'CheckForceAndReloadHW
        '
        resources.ApplyResources(Me.CheckForceAndReloadHW, "CheckForceAndReloadHW")
        Me.CheckForceAndReloadHW.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.CheckForceAndReloadHW.Name = "CheckForceAndReloadHW"
        Me.CheckForceAndReloadHW.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.Label4.Name = "Label4"
        '
        'ToggleApplyDrill
        '
        resources.ApplyResources(Me.ToggleApplyDrill, "ToggleApplyDrill")
        Me.ToggleApplyDrill.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.ToggleApplyDrill.Name = "ToggleApplyDrill"
        Me.ToggleApplyDrill.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.Label5.Name = "Label5"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.information
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.lblInfo)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.AutoEllipsis = True
        Me.lblInfo.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.lblInfo.Name = "lblInfo"
        '
        'lblDummy
        '
        resources.ApplyResources(Me.lblDummy, "lblDummy")
        Me.lblDummy.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.lblDummy.Name = "lblDummy"
        '
        'CheckUpdateBOM
        '
        resources.ApplyResources(Me.CheckUpdateBOM, "CheckUpdateBOM")
        Me.CheckUpdateBOM.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.CheckUpdateBOM.Name = "CheckUpdateBOM"
        Me.CheckUpdateBOM.UseVisualStyleBackColor = True
        '
        'CheckReloadSelection
        '
        resources.ApplyResources(Me.CheckReloadSelection, "CheckReloadSelection")
        Me.CheckReloadSelection.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        Me.CheckReloadSelection.Name = "CheckReloadSelection"
        Me.CheckReloadSelection.UseVisualStyleBackColor = True
        '
        'dlgHWUpdate
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CheckReloadSelection)
        Me.Controls.Add(Me.CheckUpdateBOM)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ToggleApplyDrill)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CheckForceAndReloadHW)
        Me.Controls.Add(Me.CheckForceUpdateHW)
        Me.Controls.Add(Me.CheckUpdateHW)
        Me.Controls.Add(Me.ToggleDisableDialog)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.lblDummy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWUpdate"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToggleDisableDialog As System.Windows.Forms.CheckBox
    Friend WithEvents CheckUpdateHW As System.Windows.Forms.RadioButton
    Friend WithEvents CheckForceUpdateHW As System.Windows.Forms.RadioButton
    Friend WithEvents CheckForceAndReloadHW As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToggleApplyDrill As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblDummy As System.Windows.Forms.Label
    Friend WithEvents CheckUpdateBOM As System.Windows.Forms.RadioButton
    Friend WithEvents CheckReloadSelection As System.Windows.Forms.RadioButton
End Class
