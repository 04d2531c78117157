<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLibraryPreview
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
        Me.ViewportLayout1 = New devDept.Eyeshot.ViewportLayout()
        Me.lblName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ViewportLayout1
        '
        Me.ViewportLayout1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewportLayout1.Name = "ViewportLayout1"
        Me.ViewportLayout1.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(484, 24)
        Me.lblName.TabIndex = 1
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dlgLibraryPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 461)
        Me.Controls.Add(Me.ViewportLayout1)
        Me.Controls.Add(Me.lblName)
        Me.Name = "dlgLibraryPreview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preview"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ViewportLayout1 As devDept.Eyeshot.ViewportLayout
    Friend WithEvents lblName As System.Windows.Forms.Label
End Class
