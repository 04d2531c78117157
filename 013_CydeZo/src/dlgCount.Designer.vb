<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCount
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

    'NOTE: the Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCount))
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.txtSuffix = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ToggleAlwaysCount = New System.Windows.Forms.CheckBox()
        Me.ToggleOKEIDByCabinet = New System.Windows.Forms.CheckBox()
        Me.ToggleDescrByName = New System.Windows.Forms.CheckBox()
        Me.txtCodeStartCnt = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToggleLockPN = New System.Windows.Forms.CheckBox()
        Me.ToggleSetPanelPN = New System.Windows.Forms.CheckBox()
        Me.txtCodePrefix = New System.Windows.Forms.TextBox()
        Me.txtCodeSuffix = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ToggleSetCabPN = New System.Windows.Forms.CheckBox()
        Me.ToggleSetCabPNByName = New System.Windows.Forms.CheckBox()
        Me.ToggleSetCabDescription = New System.Windows.Forms.CheckBox()
        Me.ToggleSetCabinetName = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtCabPrefix = New System.Windows.Forms.TextBox()
        Me.txtCabSuffix = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtPrefix
        '
        resources.ApplyResources(Me.txtPrefix, "txtPrefix")
        Me.txtPrefix.Name = "txtPrefix"
        '
        'txtSuffix
        '
        resources.ApplyResources(Me.txtSuffix, "txtSuffix")
        Me.txtSuffix.Name = "txtSuffix"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.txtPrefix)
        Me.GroupBox1.Controls.Add(Me.txtSuffix)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.ToggleAlwaysCount)
        Me.GroupBox2.Controls.Add(Me.ToggleOKEIDByCabinet)
        Me.GroupBox2.Controls.Add(Me.ToggleDescrByName)
        Me.GroupBox2.Controls.Add(Me.txtCodeStartCnt)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.ToggleLockPN)
        Me.GroupBox2.Controls.Add(Me.ToggleSetPanelPN)
        Me.GroupBox2.Controls.Add(Me.txtCodePrefix)
        Me.GroupBox2.Controls.Add(Me.txtCodeSuffix)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ToggleAlwaysCount
        '
        resources.ApplyResources(Me.ToggleAlwaysCount, "ToggleAlwaysCount")
        Me.ToggleAlwaysCount.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAlwaysCount.Name = "ToggleAlwaysCount"
        Me.ToggleAlwaysCount.TabStop = False
        Me.ToggleAlwaysCount.UseVisualStyleBackColor = False
        '
        'ToggleOKEIDByCabinet
        '
        resources.ApplyResources(Me.ToggleOKEIDByCabinet, "ToggleOKEIDByCabinet")
        Me.ToggleOKEIDByCabinet.Name = "ToggleOKEIDByCabinet"
        Me.ToggleOKEIDByCabinet.UseVisualStyleBackColor = True
        '
        'ToggleDescrByName
        '
        resources.ApplyResources(Me.ToggleDescrByName, "ToggleDescrByName")
        Me.ToggleDescrByName.BackColor = System.Drawing.Color.Transparent
        Me.ToggleDescrByName.Name = "ToggleDescrByName"
        Me.ToggleDescrByName.TabStop = False
        Me.ToggleDescrByName.UseVisualStyleBackColor = False
        '
        'txtCodeStartCnt
        '
        resources.ApplyResources(Me.txtCodeStartCnt, "txtCodeStartCnt")
        Me.txtCodeStartCnt.Name = "txtCodeStartCnt"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'ToggleLockPN
        '
        resources.ApplyResources(Me.ToggleLockPN, "ToggleLockPN")
        Me.ToggleLockPN.Name = "ToggleLockPN"
        Me.ToggleLockPN.UseVisualStyleBackColor = True
        '
        'ToggleSetPanelPN
        '
        resources.ApplyResources(Me.ToggleSetPanelPN, "ToggleSetPanelPN")
        Me.ToggleSetPanelPN.Name = "ToggleSetPanelPN"
        Me.ToggleSetPanelPN.UseVisualStyleBackColor = True
        '
        'txtCodePrefix
        '
        resources.ApplyResources(Me.txtCodePrefix, "txtCodePrefix")
        Me.txtCodePrefix.Name = "txtCodePrefix"
        '
        'txtCodeSuffix
        '
        resources.ApplyResources(Me.txtCodeSuffix, "txtCodeSuffix")
        Me.txtCodeSuffix.Name = "txtCodeSuffix"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.ToggleSetCabPN)
        Me.GroupBox4.Controls.Add(Me.ToggleSetCabPNByName)
        Me.GroupBox4.Controls.Add(Me.ToggleSetCabDescription)
        Me.GroupBox4.Controls.Add(Me.ToggleSetCabinetName)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'ToggleSetCabPN
        '
        resources.ApplyResources(Me.ToggleSetCabPN, "ToggleSetCabPN")
        Me.ToggleSetCabPN.Name = "ToggleSetCabPN"
        Me.ToggleSetCabPN.UseVisualStyleBackColor = True
        '
        'ToggleSetCabPNByName
        '
        resources.ApplyResources(Me.ToggleSetCabPNByName, "ToggleSetCabPNByName")
        Me.ToggleSetCabPNByName.Name = "ToggleSetCabPNByName"
        Me.ToggleSetCabPNByName.UseVisualStyleBackColor = True
        '
        'ToggleSetCabDescription
        '
        resources.ApplyResources(Me.ToggleSetCabDescription, "ToggleSetCabDescription")
        Me.ToggleSetCabDescription.Name = "ToggleSetCabDescription"
        Me.ToggleSetCabDescription.UseVisualStyleBackColor = True
        '
        'ToggleSetCabinetName
        '
        resources.ApplyResources(Me.ToggleSetCabinetName, "ToggleSetCabinetName")
        Me.ToggleSetCabinetName.Name = "ToggleSetCabinetName"
        Me.ToggleSetCabinetName.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.txtCabPrefix)
        Me.GroupBox5.Controls.Add(Me.txtCabSuffix)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'txtCabPrefix
        '
        resources.ApplyResources(Me.txtCabPrefix, "txtCabPrefix")
        Me.txtCabPrefix.Name = "txtCabPrefix"
        '
        'txtCabSuffix
        '
        resources.ApplyResources(Me.txtCabSuffix, "txtCabSuffix")
        Me.txtCabSuffix.Name = "txtCabSuffix"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'dlgCount
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCount"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCodePrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtCodeSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCabPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtCabSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ToggleSetCabinetName As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleSetPanelPN As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleLockPN As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCodeStartCnt As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents ToggleDescrByName As CheckBox
    Friend WithEvents ToggleOKEIDByCabinet As CheckBox
    Friend WithEvents ToggleSetCabDescription As CheckBox
    Friend WithEvents ToggleSetCabPNByName As CheckBox
    Friend WithEvents ToggleAlwaysCount As CheckBox
    Friend WithEvents ToggleSetCabPN As CheckBox
End Class
