' A dialog that gathers a set of toggle and checkbox options and returns OK when confirmed. On
' load it restores its last screen position from the user settings store, then moves itself back
' inside the host application's frame window if it lies outside; on closing it saves the position
' again. The checkbox handlers keep the dependent controls' Enabled states consistent: Delete
' disables every other option, Suppress disables Create and Dashed, and Dashed follows Create. The
' host object must be assigned through ICBaseApp before Load, or the repositioning step is
' skipped.
Imports System.Windows.Forms

Public Class dlgExplosionLines
    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

    Sub New()
        MyBase.New()

        Utils.setActiveLanguage()
        InitializeComponent()


    End Sub


    ''' <summary>
    ''' Only a setter exists; the stored reference is read solely by SetDialogPosition.
    ''' </summary>
    WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal Value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = Value

        End Set
    End Property

    Private Sub dlgForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode = Keys.Return Then
            ' Ctrl+Enter confirms like the OK button; plain Enter does nothing here.
            If e.Control Then
                btnOk_Click(btnOk, New System.EventArgs)
            Else
            End If
        End If
    End Sub

    Private Sub SetDialogPosition()
        ' Any failure, including an unassigned host object, is swallowed and the restored position
        ' is kept.
        Try
            With m_cIZBaseApp.Frame
                Dim left As Integer, top As Integer, right As Integer, bottom As Integer
                Call .GetWindowRect(left, bottom, right, top)
                Dim x As Integer = Me.Left
                Dim y As Integer = Me.Top

                ' Worked example: frame left 0, right 1000, dialog width 400 and x 1200 gives x =
                ' 500 - 200 = 300, centering the dialog horizontally.
                If x < left Or x > right Then
                    x = (left + right) / 2 - (Me.Width / 2)
                End If
                If y > top Or y < bottom Then
                    y = (top + bottom) / 2 - (Me.Height / 2)
                End If
                Me.Left = x
                Me.Top = y
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dlgExplosionLines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        ' Lets the form see Escape and Ctrl+Enter before the focused control does.
        Me.KeyPreview = True

        ' Val parses the stored text; the current position is the fallback when no setting exists
        ' yet.
        Me.Top = Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Left", CStr(Me.Left)))
        ' Runs after the restore so that a saved position outside the frame is corrected.
        SetDialogPosition()
    End Sub

    Private Sub dlgExplosionLines_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Top", CStr(Me.Top))
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Left", CStr(Me.Left))
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Only this path sets OK; Escape and Cancel close without setting it.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub CheckSuppress_CheckedChanged(sender As Object, e As EventArgs) Handles CheckSuppress.CheckedChanged

        If CheckSuppress.Checked = True Then
            ToggleCreate.Enabled = False
            ToggleDashed.Enabled = False
        Else
            ToggleCreate.Enabled = True
            If ToggleCreate.Checked = True Then
                ToggleDashed.Enabled = True
            Else
                ToggleDashed.Enabled = False
            End If

        End If
    End Sub

    Private Sub ToggleDelete_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleDelete.CheckedChanged


        If ToggleDelete.Checked = True Then
            ToggleCreate.Enabled = False
            CheckSuppress.Enabled = False
            CheckUnSuppress.Enabled = False
            ToggleDashed.Enabled = False
        Else
            ' Create stays disabled while Suppress is checked, and Dashed is enabled again only
            ' when Create is both checked and not suppressed.
            ToggleCreate.Enabled = Not CheckSuppress.Checked
            CheckSuppress.Enabled = True
            CheckUnSuppress.Enabled = True
            If ToggleCreate.Checked = True AndAlso Not CheckSuppress.Checked Then
                ToggleDashed.Enabled = True
            Else
                ToggleDashed.Enabled = False
            End If

        End If
    End Sub

    Private Sub ToggleCreate_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleCreate.CheckedChanged
        If ToggleCreate.Checked = True Then
            ToggleDashed.Enabled = True
        Else
            ToggleDashed.Enabled = False
        End If
    End Sub
End Class
