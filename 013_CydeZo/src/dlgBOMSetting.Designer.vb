<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgBOMSetting
    Inherits System.Windows.Forms.Form

    'Il form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBOMSetting))
        Me.ToggleDisableDialog = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckFullBOM = New System.Windows.Forms.RadioButton()
        Me.CheckFastBOM = New System.Windows.Forms.RadioButton()
        Me.ToggleElaborateAll = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ToggleDisableDialog
        '
        resources.ApplyResources(Me.ToggleDisableDialog, "ToggleDisableDialog")
        Me.ToggleDisableDialog.Name = "ToggleDisableDialog"
        Me.ToggleDisableDialog.UseVisualStyleBackColor = True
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
        'CheckFullBOM
        '
        resources.ApplyResources(Me.CheckFullBOM, "CheckFullBOM")
        Me.CheckFullBOM.Name = "CheckFullBOM"
        Me.CheckFullBOM.UseVisualStyleBackColor = True
        '
        'CheckFastBOM
        '
        resources.ApplyResources(Me.CheckFastBOM, "CheckFastBOM")
        Me.CheckFastBOM.Checked = True
        Me.CheckFastBOM.Name = "CheckFastBOM"
        Me.CheckFastBOM.TabStop = True
        Me.CheckFastBOM.UseVisualStyleBackColor = True
        '
        'ToggleElaborateAll
        '
        resources.ApplyResources(Me.ToggleElaborateAll, "ToggleElaborateAll")
        Me.ToggleElaborateAll.Name = "ToggleElaborateAll"
        Me.ToggleElaborateAll.UseVisualStyleBackColor = True
        '
        'dlgBOMSetting
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleElaborateAll)
        Me.Controls.Add(Me.CheckFullBOM)
        Me.Controls.Add(Me.CheckFastBOM)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ToggleDisableDialog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBOMSetting"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToggleDisableDialog As Windows.Forms.CheckBox
    Friend WithEvents btnOk As Windows.Forms.Button
    Friend WithEvents btnCancel As Windows.Forms.Button
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents CheckFullBOM As Windows.Forms.RadioButton
    Friend WithEvents CheckFastBOM As Windows.Forms.RadioButton
    Friend WithEvents ToggleElaborateAll As Windows.Forms.CheckBox
End Class
