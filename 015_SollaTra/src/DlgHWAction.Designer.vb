<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHWAction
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
    'Può essere eseguita in Progettazione Windows Form.  
    'Non utilizzare l'editor del codice per modificarla.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHWAction))
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboCosmSupp = New System.Windows.Forms.ComboBox()
        Me.ComboStructSupp = New System.Windows.Forms.ComboBox()
        Me.lblCosmetic = New System.Windows.Forms.Label()
        Me.lblStructural = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ToggleCountOnlyHW = New System.Windows.Forms.CheckBox()
        Me.CheckBOMNoChange = New System.Windows.Forms.RadioButton()
        Me.CheckBOMOff = New System.Windows.Forms.RadioButton()
        Me.CheckBOMOn = New System.Windows.Forms.RadioButton()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboCosmSupp)
        Me.GroupBox1.Controls.Add(Me.ComboStructSupp)
        Me.GroupBox1.Controls.Add(Me.lblCosmetic)
        Me.GroupBox1.Controls.Add(Me.lblStructural)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ComboCosmSupp
        '
        Me.ComboCosmSupp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCosmSupp.FormattingEnabled = True
        Me.ComboCosmSupp.Items.AddRange(New Object() {resources.GetString("ComboCosmSupp.Items"), resources.GetString("ComboCosmSupp.Items1"), resources.GetString("ComboCosmSupp.Items2")})
        resources.ApplyResources(Me.ComboCosmSupp, "ComboCosmSupp")
        Me.ComboCosmSupp.Name = "ComboCosmSupp"
        '
        'ComboStructSupp
        '
        Me.ComboStructSupp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboStructSupp.FormattingEnabled = True
        Me.ComboStructSupp.Items.AddRange(New Object() {resources.GetString("ComboStructSupp.Items"), resources.GetString("ComboStructSupp.Items1"), resources.GetString("ComboStructSupp.Items2")})
        resources.ApplyResources(Me.ComboStructSupp, "ComboStructSupp")
        Me.ComboStructSupp.Name = "ComboStructSupp"
        '
        'lblCosmetic
        '
        resources.ApplyResources(Me.lblCosmetic, "lblCosmetic")
        Me.lblCosmetic.Name = "lblCosmetic"
        '
        'lblStructural
        '
        resources.ApplyResources(Me.lblStructural, "lblStructural")
        Me.lblStructural.Name = "lblStructural"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ToggleCountOnlyHW)
        Me.GroupBox3.Controls.Add(Me.CheckBOMNoChange)
        Me.GroupBox3.Controls.Add(Me.CheckBOMOff)
        Me.GroupBox3.Controls.Add(Me.CheckBOMOn)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ToggleCountOnlyHW
        '
        resources.ApplyResources(Me.ToggleCountOnlyHW, "ToggleCountOnlyHW")
        Me.ToggleCountOnlyHW.Name = "ToggleCountOnlyHW"
        Me.ToggleCountOnlyHW.UseVisualStyleBackColor = True
        '
        'CheckBOMNoChange
        '
        resources.ApplyResources(Me.CheckBOMNoChange, "CheckBOMNoChange")
        Me.CheckBOMNoChange.Checked = True
        Me.CheckBOMNoChange.Name = "CheckBOMNoChange"
        Me.CheckBOMNoChange.TabStop = True
        Me.CheckBOMNoChange.UseVisualStyleBackColor = True
        '
        'CheckBOMOff
        '
        resources.ApplyResources(Me.CheckBOMOff, "CheckBOMOff")
        Me.CheckBOMOff.Name = "CheckBOMOff"
        Me.CheckBOMOff.UseVisualStyleBackColor = True
        '
        'CheckBOMOn
        '
        resources.ApplyResources(Me.CheckBOMOn, "CheckBOMOn")
        Me.CheckBOMOn.Name = "CheckBOMOn"
        Me.CheckBOMOn.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = Global.SollaTra.My.Resources.Resources.applay_32
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'dlgHWAction
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWAction"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBOMNoChange As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBOMOff As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBOMOn As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleCountOnlyHW As System.Windows.Forms.CheckBox
    Friend WithEvents ComboCosmSupp As System.Windows.Forms.ComboBox
    Friend WithEvents ComboStructSupp As System.Windows.Forms.ComboBox
    Friend WithEvents lblCosmetic As System.Windows.Forms.Label
    Friend WithEvents lblStructural As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
End Class
