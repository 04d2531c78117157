''' <summary>
''' Asks for the name under which the hardware user list is saved.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class dlgSetName
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblName As System.Windows.Forms.Label
    ''' <summary>
    ''' Friend, so code in the same assembly can read the typed name after ShowDialog returns.
    ''' </summary>
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Enter or this button closes the dialog with OK; Escape or Cancel closes it with Cancel.
    ''' </summary>
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblName.Location = New System.Drawing.Point(12, 12)
        Me.lblName.Size = New System.Drawing.Size(260, 18)
        Me.lblName.Text = "Name"
        Me.txtName.Location = New System.Drawing.Point(12, 32)
        Me.txtName.Size = New System.Drawing.Size(260, 20)
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(116, 62)
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 62)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(284, 97)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetName"
        Me.ShowInTaskbar = False
        Me.Text = "Name"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
