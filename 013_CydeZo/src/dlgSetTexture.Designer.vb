<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetTexture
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetTexture))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.CheckShowTextures = New System.Windows.Forms.RadioButton()
        Me.CheckHideTextures = New System.Windows.Forms.RadioButton()
        Me.ChackShowLatoAppoggio = New System.Windows.Forms.RadioButton()
        Me.ToggleTransparency = New System.Windows.Forms.CheckBox()
        Me.CheckHideBorders = New System.Windows.Forms.RadioButton()
        Me.ToggleTransparencyDoors = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'CheckShowTextures
        '
        resources.ApplyResources(Me.CheckShowTextures, "CheckShowTextures")
        Me.CheckShowTextures.Checked = True
        Me.CheckShowTextures.Name = "CheckShowTextures"
        Me.CheckShowTextures.TabStop = True
        Me.CheckShowTextures.UseVisualStyleBackColor = True
        '
        'CheckHideTextures
        '
        resources.ApplyResources(Me.CheckHideTextures, "CheckHideTextures")
        Me.CheckHideTextures.Name = "CheckHideTextures"
        Me.CheckHideTextures.UseVisualStyleBackColor = True
        '
        'ChackShowLatoAppoggio
        '
        resources.ApplyResources(Me.ChackShowLatoAppoggio, "ChackShowLatoAppoggio")
        Me.ChackShowLatoAppoggio.Name = "ChackShowLatoAppoggio"
        Me.ChackShowLatoAppoggio.UseVisualStyleBackColor = True
        '
        'ToggleTransparency
        '
        resources.ApplyResources(Me.ToggleTransparency, "ToggleTransparency")
        Me.ToggleTransparency.Name = "ToggleTransparency"
        Me.ToggleTransparency.UseVisualStyleBackColor = True
        '
        'CheckHideBorders
        '
        resources.ApplyResources(Me.CheckHideBorders, "CheckHideBorders")
        Me.CheckHideBorders.Name = "CheckHideBorders"
        Me.CheckHideBorders.UseVisualStyleBackColor = True
        '
        'ToggleTransparencyDoors
        '
        resources.ApplyResources(Me.ToggleTransparencyDoors, "ToggleTransparencyDoors")
        Me.ToggleTransparencyDoors.Name = "ToggleTransparencyDoors"
        Me.ToggleTransparencyDoors.UseVisualStyleBackColor = True
        '
        'dlgSetTexture
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleTransparencyDoors)
        Me.Controls.Add(Me.CheckHideBorders)
        Me.Controls.Add(Me.ToggleTransparency)
        Me.Controls.Add(Me.ChackShowLatoAppoggio)
        Me.Controls.Add(Me.CheckHideTextures)
        Me.Controls.Add(Me.CheckShowTextures)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetTexture"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents CheckShowTextures As System.Windows.Forms.RadioButton
    Friend WithEvents CheckHideTextures As System.Windows.Forms.RadioButton
    Friend WithEvents ChackShowLatoAppoggio As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleTransparency As System.Windows.Forms.CheckBox
    Friend WithEvents CheckHideBorders As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleTransparencyDoors As System.Windows.Forms.CheckBox
End Class
