' Event handlers for the hardware placement dialog that pass control changes into the shared
' m_cHardware object. Saving a user list asks for a name and confirms before overwriting an
' existing list. Preview shows the configuration that matches the selected tab. The type combo
' writes to m_cHardware only when neither m_bOnInit nor m_bDontUpdateItems is set, so changes made
' by code are ignored.
Option Explicit On

Imports System.Windows.Forms

Partial Public Class dlgHWPlacement
    Inherits System.Windows.Forms.Form

    Private Sub BtnAddNewUserList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddNewUserList.Click
        Dim dlg As New dlgSetName
        If dlg.ShowDialog = DialogResult.OK Then
            Dim sName As String = dlg.txtName.Text.Trim

            If DataUtils.DoesUserListExist(sName) Then
                Dim sMsg As String = My.Resources.SN_REPLACE_HWCONFIG
                sMsg = sMsg.Replace("%s", sName)
                ' Only an explicit Yes goes on to save; No, Cancel or closing the box leaves the
                ' existing list untouched.
                If MessageBox.Show(sMsg, "Jalsario Engineering", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Exit Sub
                End If
            End If

            DataUtils.SaveUserList(sName, m_cHardware.Configurations)
        End If
    End Sub


    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Cursor.Current = Cursors.WaitCursor

        ' The selected tab index is used directly as the configuration index, so tab order must
        ' match item order in m_cHardware.
        Dim cConfig As HWConfiguration = m_cHardware.Item(TabConfigs.SelectedIndex)
        Using dlg As New dlgHWPreview
            dlg.ICBaseApp = m_cIZBaseApp
            dlg.SelectedHWDir = cConfig.HWDir
            dlg.SelectedHW = cConfig.HWFileName
            dlg.ShowDialog()
        End Using

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub ComboHWType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHWType.SelectedIndexChanged
        If m_bOnInit = True Then Exit Sub
        If m_bDontUpdateItems = True Then Exit Sub

        m_cHardware.TypeOfHardware = ComboHWType.SelectedIndex
    End Sub

    Private Sub ToggleSinglePlacement_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleSinglePlacement.CheckedChanged
        ' The toggle means single placement, so its checked state is inverted; checked gives
        ' GridMultiPlacement = False.
        m_cHardware.GridMultiPlacement = Not (ToggleSinglePlacement.Checked)
    End Sub

    Private Sub txtX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtX.TextChanged

    End Sub

    Private Sub txtY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtY.TextChanged

    End Sub

    Private Sub txtZ_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZ.TextChanged

    End Sub


End Class
