' Shows the stored BOM creation settings from Utils and lets the user change them. Load copies the
' stored values into the controls while b_EndInit is False, and each change handler then writes
' the new value straight back to Utils, so changes are kept even when the dialog is cancelled.
Imports System.Windows.Forms
Imports CX_ICAOCommon
Imports Infragistics.Win.UltraWinGrid

Public Class dlgBOMSetting
    ''' <summary>
    ''' Stays False during Load, so setting controls from stored values does not trigger guarded
    ''' handlers to write them back.
    ''' </summary>
    Private b_EndInit As Boolean

    Public Sub New()

        Utils.setActiveLanguage()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub dlgForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Only Ctrl+Enter confirms the dialog; a plain Enter does nothing here.
            If e.Control Then
                btnOk_Click(btnOk, New System.EventArgs)
            Else

            End If
        End If
    End Sub

    Private Sub dlgBOMSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        b_EndInit = False
        Me.KeyPreview = True
        If Utils.getExportFeatureDataStatus() Then
            CheckFullBOM.Checked = True
        Else
            CheckFastBOM.Checked = True
        End If
        If Utils.GetElaborateUnmarkedElementsSetting() Then
            ToggleElaborateAll.Checked = True
        End If

        b_EndInit = True
    End Sub


    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Only this path sets OK; Escape and Cancel close without setting a result.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ToggleDisableDialog_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleDisableDialog.CheckedChanged
        If b_EndInit Then
            ' Only switching the toggle on writes a setting; switching it off changes nothing
            ' stored.
            If ToggleDisableDialog.Checked() Then
                Utils.SetCreateBOMDialogActive(True)
            End If
        End If
    End Sub

    Private Sub CheckFastBOM_CheckedChanged(sender As Object, e As EventArgs) Handles CheckFastBOM.CheckedChanged
        If b_EndInit Then
            If CheckFastBOM.Checked() Then
                Utils.SetExportFeatureDataStatus(False)
            End If
        End If
    End Sub

    Private Sub CheckFullBOM_CheckedChanged(sender As Object, e As EventArgs) Handles CheckFullBOM.CheckedChanged
        ' This handler has no b_EndInit check, so checking the box in Load writes True back to
        ' storage.
        If CheckFullBOM.Checked() Then
            Utils.SetExportFeatureDataStatus(True)
        End If
    End Sub

    Private Sub ToggleElaborateAll_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleElaborateAll.CheckedChanged
        ' This handler has no b_EndInit check either, so it also runs when Load sets the toggle.
        Utils.SetElaborateUnmarkedElementsSetting(Val(ToggleElaborateAll.Checked()))
    End Sub
End Class
