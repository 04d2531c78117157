<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgExplosionLines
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExplosionLines))
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.CheckSuppress = New System.Windows.Forms.RadioButton()
        Me.CheckUnSuppress = New System.Windows.Forms.RadioButton()
        Me.ToggleCreate = New System.Windows.Forms.CheckBox()
        Me.ToggleDelete = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ToggleDashed = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.ImageKey = My.Resources.Resources.SN_ACTIONINFO_UPDATEHW
        resources.ApplyResources(Me.lblMsg, "lblMsg")
        Me.lblMsg.Name = "lblMsg"
        '
        'CheckSuppress
        '
        resources.ApplyResources(Me.CheckSuppress, "CheckSuppress")
        Me.CheckSuppress.Name = "CheckSuppress"
        Me.CheckSuppress.UseVisualStyleBackColor = True
        '
        'CheckUnSuppress
        '
        Me.CheckUnSuppress.Checked = True
        resources.ApplyResources(Me.CheckUnSuppress, "CheckUnSuppress")
        Me.CheckUnSuppress.Name = "CheckUnSuppress"
        Me.CheckUnSuppress.TabStop = True
        Me.CheckUnSuppress.UseVisualStyleBackColor = True
        '
        'ToggleCreate
        '
        resources.ApplyResources(Me.ToggleCreate, "ToggleCreate")
        Me.ToggleCreate.Name = "ToggleCreate"
        Me.ToggleCreate.UseVisualStyleBackColor = True
        '
        'ToggleDelete
        '
        resources.ApplyResources(Me.ToggleDelete, "ToggleDelete")
        Me.ToggleDelete.Name = "ToggleDelete"
        Me.ToggleDelete.UseVisualStyleBackColor = True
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
        'ToggleDashed
        '
        Me.ToggleDashed.Checked = True
        Me.ToggleDashed.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ToggleDashed, "ToggleDashed")
        Me.ToggleDashed.Name = "ToggleDashed"
        Me.ToggleDashed.UseVisualStyleBackColor = True
        '
        'dlgExplosionLines
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleDashed)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ToggleDelete)
        Me.Controls.Add(Me.ToggleCreate)
        Me.Controls.Add(Me.CheckUnSuppress)
        Me.Controls.Add(Me.CheckSuppress)
        Me.Controls.Add(Me.lblMsg)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExplosionLines"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblMsg As Label
    Friend WithEvents CheckSuppress As RadioButton
    Friend WithEvents CheckUnSuppress As RadioButton
    Friend WithEvents ToggleCreate As CheckBox
    Friend WithEvents ToggleDelete As CheckBox
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents ToggleDashed As CheckBox
End Class
