Option Strict Off
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' The handlers of the placement dialog's controls: OK, Apply and Cancel, the toggles, the
''' numeric fields, the rotation buttons, the lists of settings and user lists, the hardware
''' picker and the configurations (saved lists of the library, the grid and its cell editors).
''' </summary>
Partial Public Class dlgHWPlacement
    Inherits System.Windows.Forms.Form

    ''' <summary>True while GroupSaveConfig loads a configuration file, False while it saves one.</summary>
    Private m_bLoadConfigMode As Boolean

#Region "Buttons"

    ''' <summary>
    ''' Setting m_bConfirmed before Close tells the closing code that OK, not Cancel or the window's
    ''' close box, ended the dialog, so the edited values are kept and placed.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' FormClosing places the hardware; a confirmed edit keeps the dialog's values.
        m_bConfirmed = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only closes the form; m_bConfirmed stays as it was, so the closing code handles this like
    ''' any other close that did not come from OK.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Placement can take a while, so the wait cursor is shown until the end of the handler,
        ' where it is reset.
        Cursor.Current = Cursors.WaitCursor
        ' Places every configuration (start index 0, full placement) with drilling as the drill
        ' toggle shows; the preview toggle's Off branch uses the other form of the call.
        m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked)
        ' The placement sorts the configurations of a grid by length and thickness.
        If GroupConfig.Visible And GridConfig.ColumnCount > 0 Then
            ' Repopulating rebuilds the rows from the configuration list, so the selected row must
            ' be highlighted again afterwards.
            populateGridConfigs()
            HighlightActiveRow()
        End If
        ' The values are now placed, so Apply stays off until ResetApplyEnableState runs after the
        ' next edit.
        btnApply.Enabled = False
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' The license class shows its information panel from the license file in the application
        ' folder, with the title and a version string built as Major.Minor.Revision (for example
        ' 2.1.5); the build number is not shown.
        Dim cLic As New JalsarioMain.JalsarioLic
        cLic.showInformations(Utils.GetAppFolder() & "\JalsarioEng.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

#End Region

#Region "Toggles"

    Private Sub ToggleDrill_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleDrill.CheckedChanged
        ' Before the hardware object exists there is nothing to write to, so the toggle only
        ' changes its own state.
        If m_cHardware Is Nothing Then Exit Sub
        m_cHardware.ApplyDrills = ToggleDrill.Checked
        ' During initialisation the flag is still copied to the hardware, but Apply and the
        ' preview are left alone, because loading the dialog is not an edit.
        If m_bOnInit Then Exit Sub
        ResetApplyEnableState()
        RefreshPreview()
    End Sub

    Private Sub ToggleMirror_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleMirror.CheckedChanged
        If m_cHardware Is Nothing Then Exit Sub
        m_cHardware.ApplyMirrorToComponent = ToggleMirror.Checked
        ' The mirror button keeps its state in its Tag as "1" or "0", so btnIsMirrored_Click can
        ' flip the toggle without tracking the state anywhere else.
        btnIsMirrored.Tag = If(ToggleMirror.Checked, "1", "0")
        If m_bOnInit Then Exit Sub
        ResetApplyEnableState()
        RefreshPreview()
    End Sub

    Private Sub btnIsMirrored_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIsMirrored.Click
        ' Writing Checked raises ToggleMirror_CheckedChanged when the value changes, and that
        ' handler updates the hardware, the Tag and the preview. Tag "1" gives False and any other
        ' Tag gives True.
        ToggleMirror.Checked = (btnIsMirrored.Tag <> "1")
    End Sub

    Private Sub ToggleOppositeSide_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleOppositeSide.CheckedChanged
        If m_cHardware Is Nothing Then Exit Sub
        ' Only the hardware flag and the Apply state change here; the preview is not placed again.
        m_cHardware.ApplyOnOppositeSide = ToggleOppositeSide.Checked
        ResetApplyEnableState()
    End Sub

    Private Sub ToggleOptimize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleOptimize.CheckedChanged
        ' An optimized configuration calculates its number of elements.
        txtN.Visible = Not ToggleOptimize.Checked
        txtCalcN.Visible = ToggleOptimize.Checked
        ' m_bDontUpdateItems is set while the dialog fills its fields from a configuration, so the
        ' toggle changing then is not taken as an edit.
        If m_cHardware Is Nothing Or m_bOnInit Or m_bDontUpdateItems Then Exit Sub
        Dim cConfig As HWConfiguration = CurrentConfig()
        If cConfig Is Nothing Then Exit Sub
        cConfig.Optimized = ToggleOptimize.Checked
        ResetApplyEnableState()
        ' With Optimized changed, UpdateItemValues recomputes and shows the item values, including
        ' the calculated element count shown in txtCalcN.
        UpdateItemValues(cConfig)
    End Sub

    ''' <summary>
    ''' On: the hardware is placed on the panel at once. Off: only the light preview of the current
    ''' configuration is shown, and the hardware is placed when the dialog closes.
    ''' </summary>
    Private Sub TogglePreview_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogglePreview.CheckedChanged
        ' Switching the toggle while the form loads places nothing.
        If m_cHardware Is Nothing Or m_bOnInit Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        If TogglePreview.Checked Then
            m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked)
        Else
            ' Places only the configuration of the selected tab (index 0 when no tab is selected),
            ' with the second and third arguments False, so no full placement and no drilling.
            m_cHardware.PlaceHWComponents(Math.Max(TabConfigs.SelectedIndex, 0), False, False)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Load first shows the last choice (registry), then an edited hardware's own; the choice is
    ''' the hardware's once the form is on screen.
    ''' </summary>
    Private Sub ToggleAddToBOM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleAddToBOM.CheckedChanged
        ' Until Shown has run, changes come from Load restoring the saved choice and then the
        ' edited hardware's own, so they must not overwrite the hardware's flag.
        If m_cHardware Is Nothing Or Not m_bShown Then Exit Sub
        m_cHardware.AddToBOM = ToggleAddToBOM.Checked
    End Sub

    ''' <summary>
    ''' Set once by dlgHWPlacement_Shown. From then on ToggleAddToBOM writes its changes through to
    ''' the hardware.
    ''' </summary>
    Private m_bShown As Boolean

    Private Sub dlgHWPlacement_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        m_bShown = True
        ' Copies the toggle's final state after Load, so the hardware gets whichever value Load
        ' left on screen.
        If m_cHardware IsNot Nothing Then m_cHardware.AddToBOM = ToggleAddToBOM.Checked
    End Sub

    Private Sub ComboApplyTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboApplyTo.SelectedIndexChanged
        If m_cHardware Is Nothing Then Exit Sub
        ' The hardware stores the combo's index as-is, so the order of the combo's items must
        ' match the values ApplyHardwareTo expects.
        m_cHardware.ApplyHardwareTo = ComboApplyTo.SelectedIndex
    End Sub

    ''' <summary>
    ''' With the preview on, a change is placed on the panel at once.
    ''' </summary>
    Private Sub RefreshPreview()
        ' This does not check m_cHardware itself, so every caller tests it for Nothing first.
        If TogglePreview.Checked Then m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked)
    End Sub

#End Region

#Region "Numeric fields"

    ''' <summary>
    ''' Lets through only what a number needs (digits, one separator, a leading minus where
    ''' bNegative, editing keys); True when Enter was pressed, which confirms the value.
    ''' </summary>
    Friend Shared Function NumericKeyPress(ByVal e As KeyPressEventArgs, ByVal strText As String, Optional ByVal bInteger As Boolean = False, Optional ByVal bNegative As Boolean = False) As Boolean
        ' Enter is swallowed, so it neither beeps nor reaches the control, and the True result
        ' tells the caller to commit the field.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            Return True
        End If
        ' Control characters such as Backspace and Delete pass, as do digits, so editing keys
        ' always work.
        If Char.IsControl(e.KeyChar) Or Char.IsDigit(e.KeyChar) Then Return False
        ' Point and comma both count as the separator, and a second one is refused whichever form
        ' the first took: with text "1.5", typing "," is rejected.
        If Not bInteger And (e.KeyChar = "."c Or e.KeyChar = ","c) Then
            If strText.Contains(".") Or strText.Contains(",") Then e.Handled = True
            Return False
        End If
        ' A minus is refused only when the text already holds one; where the caret stands is not
        ' checked.
        If bNegative And e.KeyChar = "-"c Then
            If strText.Contains("-") Then e.Handled = True
            Return False
        End If
        ' Any other character, such as a letter or a space, is rejected.
        e.Handled = True
        Return False
    End Function

    ''' <summary>The value of a numeric field; a comma is taken as the decimal separator too.</summary>
    Friend Shared Function NumericValue(ByVal strText As String) As Double
        ' Val reads up to the first character it cannot parse and gives 0 for an empty string:
        ' "3,5" becomes "3.5" and gives 3.5, while "12mm" gives 12.
        Return Val(strText.Replace(",", "."))
    End Function

    Private Sub ComboStep_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboStep.KeyPress
        ' The value is written only when Enter is pressed; typing alone changes nothing in the
        ' configuration.
        If NumericKeyPress(e, ComboStep.Text) Then SetConfigValue(Sub(c) c.StepDist = NumericValue(ComboStep.Text))
    End Sub

    Private Sub ComboStep_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboStep.SelectedIndexChanged
        ' When the list selection is cleared, SelectedIndexChanged fires with no item, and that is
        ' skipped.
        If ComboStep.SelectedItem Is Nothing Then Exit Sub
        SetConfigValue(Sub(c) c.StepDist = NumericValue(ComboStep.SelectedItem.ToString))
    End Sub

    Private Sub txtN_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtN.KeyPress
        ' Whole numbers only. CInt rounds Val's result, but with bInteger True no separator can be
        ' typed, so the text is always a whole number.
        If NumericKeyPress(e, txtN.Text, True) Then SetConfigValue(Sub(c) c.Elements = CInt(NumericValue(txtN.Text)))
    End Sub

    Private Sub txtD0_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtD0.KeyPress
        If NumericKeyPress(e, txtD0.Text) Then SetConfigValue(Sub(c) c.StartDistance = NumericValue(txtD0.Text))
    End Sub

    Private Sub txtD1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtD1.KeyPress
        If NumericKeyPress(e, txtD1.Text) Then SetConfigValue(Sub(c) c.EndDistance = NumericValue(txtD1.Text))
    End Sub

    Private Sub txtConfZ_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtConfZ.KeyPress
        ' The Z position and the centre offset allow a minus sign; the step and the start and end
        ' distances do not.
        If NumericKeyPress(e, txtConfZ.Text, False, True) Then SetConfigValue(Sub(c) c.ZPosition = NumericValue(txtConfZ.Text))
    End Sub

    Private Sub txtOffsetCnt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtOffsetCnt.KeyPress
        If NumericKeyPress(e, txtOffsetCnt.Text, False, True) Then SetConfigValue(Sub(c) c.OffsetFromCenter = NumericValue(txtOffsetCnt.Text))
    End Sub

    ''' <summary>
    ''' Writes a value into the configuration of the selected tab and shows what it gives.
    ''' </summary>
    Private Sub SetConfigValue(ByVal setValue As Action(Of HWConfiguration))
        ' These are the same guards as in the toggles: no hardware yet, the form still loading, or
        ' the dialog filling its own fields.
        If m_cHardware Is Nothing Or m_bOnInit Or m_bDontUpdateItems Then Exit Sub
        Dim cConfig As HWConfiguration = CurrentConfig()
        If cConfig Is Nothing Then Exit Sub
        ' The lambda receives the selected tab's configuration, so each field handler only states
        ' which property it sets.
        setValue(cConfig)
        ResetApplyEnableState()
        ' UpdateItemValues runs after the write, so the derived values it shows come from the new
        ' setting; the preview is placed last, from the updated configuration.
        UpdateItemValues(cConfig)
        RefreshPreview()
    End Sub

    ''' <summary>The configuration of the selected tab (the first when none is selected).</summary>
    Private Function CurrentConfig() As HWConfiguration
        ' SelectedIndex is -1 when no tab is selected; Math.Max turns it into 0. With no
        ' configurations this returns whatever Item gives, and the callers treat Nothing as
        ' nothing to edit.
        Return m_cHardware.Item(Math.Max(TabConfigs.SelectedIndex, 0))
    End Function

    Private Sub txtX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtX.KeyPress
        ' Position fields accept negative values, and the new coordinate goes through SetPosition,
        ' which also refreshes the configuration's item values.
        If NumericKeyPress(e, txtX.Text, False, True) Then SetPosition(Sub() m_cHardware.PosX = NumericValue(txtX.Text))
    End Sub

    Private Sub txtY_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtY.KeyPress
        If NumericKeyPress(e, txtY.Text, False, True) Then SetPosition(Sub() m_cHardware.PosY = NumericValue(txtY.Text))
    End Sub

    Private Sub txtZ_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtZ.KeyPress
        If NumericKeyPress(e, txtZ.Text, False, True) Then SetPosition(Sub() m_cHardware.PosZ = NumericValue(txtZ.Text))
    End Sub

    ''' <summary>
    ''' The parametric positions take an expression of the panel's sizes (L, H, S), so they are
    ''' not filtered; Enter sets it.
    ''' </summary>
    Private Sub TxtParamX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TxtParamX.KeyPress
        ' Every key except Enter is left to the text box, so any expression can be typed; only
        ' Enter commits it.
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        e.Handled = True
        ' The typed text is converted to the hardware's internal expression form before it is
        ' stored. GetParamExpression_X and ConvertExpressionToReadable turn it back for display.
        SetPosition(Sub() m_cHardware.SetParamExpression_X(m_cHardware.ConvertStringToExpression(TxtParamX.Text)))
    End Sub

    Private Sub txtParamY_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtParamY.KeyPress
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        e.Handled = True
        SetPosition(Sub() m_cHardware.SetParamExpression_Y(m_cHardware.ConvertStringToExpression(txtParamY.Text)))
    End Sub

    Private Sub txtParamZ_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtParamZ.KeyPress
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        e.Handled = True
        SetPosition(Sub() m_cHardware.SetParamExpression_Z(m_cHardware.ConvertStringToExpression(txtParamZ.Text)))
    End Sub

    ''' <summary>
    ''' Moves the placement origin and shows the resulting position.
    ''' </summary>
    Private Sub SetPosition(ByVal setValue As Action)
        ' Unlike SetConfigValue, this does not check m_bDontUpdateItems.
        If m_cHardware Is Nothing Or m_bOnInit Then Exit Sub
        setValue()
        ' The positions are read back from the hardware rather than taken from the text, so after
        ' an expression is set the fields show what the hardware now holds. ICPrecision gives the
        ' decimals: 12.34567 with precision 2 shows 12.35.
        txtX.Text = Math.Round(m_cHardware.PosX, m_cHardware.ICPrecision)
        txtY.Text = Math.Round(m_cHardware.PosY, m_cHardware.ICPrecision)
        txtZ.Text = Math.Round(m_cHardware.PosZ, m_cHardware.ICPrecision)
        ResetApplyEnableState()
        ' Moving the origin can change what a configuration yields, so the current one's item
        ' values are recomputed.
        Dim cConfig As HWConfiguration = CurrentConfig()
        If cConfig IsNot Nothing Then UpdateItemValues(cConfig)
        RefreshPreview()
    End Sub

    ''' <summary>
    ''' The distance of the hardware from the edge; on a curved edge it also changes the length
    ''' available.
    ''' </summary>
    Private Sub txtOffset_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtOffset.KeyPress
        ' A Continue-style exit: every key except Enter was already filtered by NumericKeyPress
        ' and needs nothing more.
        If Not NumericKeyPress(e, txtOffset.Text, False, True) Then Exit Sub
        If m_cHardware Is Nothing Then Exit Sub
        ' SetBorderOffset recomputes LenY, so the length is read only after the offset is set.
        m_cHardware.SetBorderOffset(NumericValue(txtOffset.Text))
        ' m_dPanelLength is kept in step with the hardware's LenY, and the status label shows it
        ' to three decimals: 1234.56789 shows "Max Len: 1234.568".
        m_dPanelLength = m_cHardware.LenY
        tsLblMaxY.Text = "Max Len: " & Math.Round(m_cHardware.LenY, 3)
        ResetApplyEnableState()
        Dim cConfig As HWConfiguration = CurrentConfig()
        If cConfig IsNot Nothing Then UpdateItemValues(cConfig)
        RefreshPreview()
    End Sub

#End Region

#Region "Rotation"

    Private Sub btnRotX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotX.Click
        ' Axis codes 1, 2 and 3 stand for x, y and z. The clicked button is passed along so that
        ' its Tag counts the turns.
        RotateConfig(CurrentConfig(), 1, btnRotX)
    End Sub

    Private Sub btnRotY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotY.Click
        RotateConfig(CurrentConfig(), 2, btnRotY)
    End Sub

    Private Sub btnRotZ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotZ.Click
        RotateConfig(CurrentConfig(), 3, btnRotZ)
    End Sub

    ''' <summary>
    ''' Turns the hardware of a configuration by a further 90 degrees about its axis iAxis (1 x,
    ''' 2 y, 3 z); the button's Tag counts the turns (0, 90, 180, 270).
    ''' </summary>
    Private Sub RotateConfig(ByVal cConfig As HWConfiguration, ByVal iAxis As Integer, ByVal btn As Button)
        If cConfig Is Nothing Then Exit Sub
        ' The matrix starts as the identity, so a configuration with no rotation (a zero-length
        ' axis) turns from the unrotated state.
        Dim cMatrix As New ICAOCommon.ICMatrix4d
        cMatrix.SetIdentity()
        Dim cAxis As New ICAOCommon.ICVector4d
        cAxis.SetPosition(cConfig.RotationX, cConfig.RotationY, cConfig.RotationZ)
        ' Rebuilds the present orientation from the stored axis and angle. Without this step each
        ' click would overwrite the previous rotation instead of adding to it.
        If cAxis.Length > 0 Then cMatrix.SetRotationAboutArbitraryAxis(cAxis, cConfig.AngleRotation, False)
        cMatrix.SetRotation(iAxis, 90, True)
        Dim dx, dy, dz, dAngle As Double
        ' The combined orientation is turned back into a single axis and angle, the form that the
        ' configuration stores.
        cMatrix.GetAxisAndAngle(dx, dy, dz, dAngle)
        ' Rounding to 6 decimals removes floating-point noise, so repeated turns do not leave
        ' values such as 0.9999999 in the stored axis.
        cConfig.SetRotation(Math.Round(dx, 6), Math.Round(dy, 6), Math.Round(dz, 6), Math.Round(dAngle, 6))
        ' The Tag counts in 90-degree steps and wraps around: "270" becomes "0". Grid rotations
        ' pass Nothing and keep no count.
        If btn IsNot Nothing Then btn.Tag = CStr((Val(btn.Tag) + 90) Mod 360)
        ResetApplyEnableState()
        UpdateItemValues(cConfig)
        RefreshPreview()
    End Sub

#End Region

#Region "Lists of settings, user lists and the hardware picker"

    ''' <summary>
    ''' A saved list of configurations (Hardware\Data\UserList) replaces the configurations, one
    ''' tab each.
    ''' </summary>
    Private Sub btnOpenHWList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenHWList.Click
        ' The user-list dialog is modal. Its SelectedHWConf is read after it closes.
        Dim dlg As New dlgHWUserList
        dlg.ICBaseApp = m_cIZBaseApp
        dlg.ShowDialog()
        Dim cList As ArrayList = dlg.SelectedHWConf
        ' A closed dialog with no choice, or an empty list, leaves the current configurations as
        ' they are.
        If cList Is Nothing OrElse cList.Count = 0 Then Exit Sub

        ' The list replaces all configurations, so the tabs must be rebuilt before
        ' UpdateDialogByConfig(0) fills the fields from the first one.
        m_cHardware.Configurations = cList
        RebuildConfigTabs()
        UpdateDialogByConfig(0)
        ResetApplyEnableState()
        RefreshPreview()
    End Sub

    ''' <summary>
    ''' A saved setting (mode, step, distances, elements) is taken into the current configuration.
    ''' </summary>
    Private Sub BtnOpenSettingList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOpenSettingList.Click
        OpenSettingList(False)
    End Sub

    ''' <summary>
    ''' The current configuration is saved as a new setting, then the list opens on it.
    ''' </summary>
    Private Sub BtnAddNewSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAddNewSetting.Click
        OpenSettingList(True)
    End Sub

    Private Sub OpenSettingList(ByVal bAddCurrent As Boolean)
        ' The configuration is taken before the dialog opens, so the values go to the tab that was
        ' current when the button was pressed.
        Dim cConfig As HWConfiguration = CurrentConfig()
        Dim dlg As New dlgSettingList
        dlg.ICBaseApp = m_cIZBaseApp
        If bAddCurrent Then
            ' When adding, the dialog receives the current configuration itself and creates its
            ' new record from it.
            dlg.SelectedHWConf = cConfig
            dlg.CreateNewRecord = True
        End If
        dlg.ShowDialog()
        Dim cSetting As HWConfiguration = dlg.SelectedHWConf
        If cSetting Is Nothing Or cConfig Is Nothing Then Exit Sub
        ' If the dialog hands back the very object it was given, there is nothing to copy.
        If cSetting Is cConfig Then Exit Sub

        ' Only the distribution fields are copied; the hardware, rotation and position of the
        ' configuration are kept.
        cConfig.Mode = cSetting.Mode
        cConfig.StepDist = cSetting.StepDist
        cConfig.StartDistance = cSetting.StartDistance
        cConfig.EndDistance = cSetting.EndDistance
        cConfig.Elements = cSetting.Elements
        cConfig.Optimized = cSetting.Optimized
        ' Refills the whole dialog from the changed configuration, so every field shows the copied
        ' values.
        UpdateDialogByConfig(Math.Max(TabConfigs.SelectedIndex, 0))
        ResetApplyEnableState()
        RefreshPreview()
    End Sub

    ''' <summary>
    ''' The hardware library opens as a picker; the element picked becomes the hardware of the
    ''' current configuration.
    ''' </summary>
    Private Sub btnBrowseComponent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseComponent.Click
        Dim cConfig As HWConfiguration = CurrentConfig()
        If Not PickHardware(cConfig) Then Exit Sub

        ' The name box's Tag holds the file name and the library box's Tag the folder, so later
        ' code can reach the file without parsing the displayed text.
        txtHWName.Text = cConfig.HWName
        txtHWName.Tag = cConfig.HWFileName
        txtLibrary.Text = cConfig.HWDir
        txtLibrary.Tag = cConfig.HWDir
        ' The picked element's positional parameters replace the hardware's parametric position,
        ' so the X and Y expression fields are read back from the hardware.
        m_cHardware.SetParametricalPosition(cConfig.PositionalParam)
        TxtParamX.Text = m_cHardware.ConvertExpressionToReadable(m_cHardware.GetParamExpression_X())
        txtParamY.Text = m_cHardware.ConvertExpressionToReadable(m_cHardware.GetParamExpression_Y())
        ResetApplyEnableState()
        UpdateItemValues(cConfig)
        RefreshPreview()
    End Sub

    ''' <summary>
    ''' Opens the hardware library to pick an element for cConfig; True when one was picked.
    ''' </summary>
    Private Function PickHardware(ByVal cConfig As HWConfiguration) As Boolean
        If cConfig Is Nothing Then Return False
        ' The library manager opens in selection mode and shares this dialog's hardware object.
        Dim dlg As New dlgHWLibraryMgr
        dlg.IronCADApplication = m_cIZBaseApp
        dlg.Hardware = m_cHardware
        dlg.OpenToSelectHW = True
        dlg.ShowDialog()
        ' An empty SelectedHWFile means the library was closed without a pick; cConfig is then
        ' left untouched.
        If dlg.SelectedHWFile = "" Then Return False

        cConfig.HWName = dlg.SelectedHW
        ' Any backslash is turned into the platform's separator so GetFileName can split the path.
        ' "Lib\Hinges\h1.ics" gives "h1.ics".
        cConfig.HWFileName = IO.Path.GetFileName(dlg.SelectedHWFile.Replace("\", IO.Path.DirectorySeparatorChar))
        cConfig.HWDir = dlg.SelectedHWDir
        ' The positional parameter is looked up from the library folder and the file name that
        ' were just stored, so it must come after both.
        cConfig.PositionalParam = DataUtils.GetPositionalParam(cConfig.HWDir, cConfig.HWFileName)
        Return True
    End Function

    ''' <summary>One tab "Conf:n" per configuration.</summary>
    Private Sub RebuildConfigTabs()
        ' Tabs follow the list by index: tab i shows configuration i, and CurrentConfig depends on
        ' that.
        TabConfigs.TabPages.Clear()
        For i As Integer = 0 To m_cHardware.Configurations.Count - 1
            ' + binds before &, so the number is i + 1: configuration 0 is labelled 1, and three
            ' configurations give tabs 1 to 3.
            TabConfigs.TabPages.Add(My.Resources.SN_CONF & " " & i + 1)
        Next
        ' With a single tab, removing is turned off so at least one configuration always remains.
        BtnRemoveConf.Enabled = (TabConfigs.TabPages.Count > 1)
    End Sub

#End Region

#Region "Configurations of the library"

    ''' <summary>
    ''' A configuration saved in the library (Hardware\Data\HWConfigurationsV14.xml) replaces the
    ''' configurations and opens the grid; "no configuration" goes back to the tabs.
    ''' </summary>
    Private Sub ComboConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboConfig.SelectedIndexChanged
        ' m_bDontUpdateGrid is set whenever code changes the combo itself (delete, close, save),
        ' so only the user's own picks load anything.
        If m_bOnInit Or m_bDontUpdateGrid Or m_cHardware Is Nothing Then Exit Sub
        If ComboConfig.SelectedIndex < 0 Then Exit Sub

        Dim strName As String = ComboConfig.Text
        ' Item 0 is the "no configuration" entry.
        If ComboConfig.SelectedIndex = 0 Then
            CloseGridConfig()
        ElseIf strName = My.Resources.SN_CONFIGURATIONFROMELEMENT Then
            ' The from-element entry opens the grid on the configurations already held, without
            ' loading anything.
            ShowGridConfig(strName)
        Else
            ' bSingle goes in from the hardware's current multi-placement flag, and after loading
            ' it is written to both the toggle and GridMultiPlacement, so the two agree.
            Dim bSingle As Boolean = Not m_cHardware.GridMultiPlacement
            Dim cConfigs As New ArrayList
            ' When loading fails, the configurations, the flags and the layout stay as they were.
            If DataUtils.populateHWConfigs(strName, cConfigs, bSingle) Then
                For Each cConf As HWConfiguration In cConfigs
                    ' NotInGrid False marks the loaded configurations as grid rows;
                    ' CloseGridConfig sets it back to True.
                    cConf.NotInGrid = False
                Next
                m_cHardware.Configurations = cConfigs
                ToggleSinglePlacement.Checked = bSingle
                m_cHardware.GridMultiPlacement = Not bSingle
                ShowGridConfig(strName)
                ResetApplyEnableState()
                RefreshPreview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new grid of configurations, seeded with the current ones; it is named in txtConfigName
    ''' and saved with btnSaveConfig.
    ''' </summary>
    Private Sub btnAddNewConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewConfig.Click
        ' The current configurations become the rows of the new grid.
        For Each cConf As HWConfiguration In m_cHardware.Configurations
            cConf.NotInGrid = False
        Next
        ' An empty name leaves txtConfigName empty for the user to fill before saving.
        ShowGridConfig("")
        txtConfigName.Focus()
    End Sub

    Private Sub btnDeleteConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteConfiguration.Click
        ' Index 0 (no configuration) and a missing selection cannot be deleted.
        If ComboConfig.SelectedIndex <= 0 Then Exit Sub
        Dim strName As String = ComboConfig.Text
        ' The from-element entry is not stored in the library, so it cannot be deleted.
        If strName = My.Resources.SN_CONFIGURATIONFROMELEMENT Then Exit Sub
        If MessageBox.Show(My.Resources.SN_CONFIRMDELETECONFIG, "Jalsario Engineering", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub

        If DataUtils.DeleteConfiguration(strName) Then
            ' The guard keeps ComboConfig_SelectedIndexChanged from running when the selection
            ' moves to 0, and CloseGridConfig is called directly instead.
            m_bDontUpdateGrid = True
            ' The combo item is removed only after DataUtils has deleted the stored configuration
            ' successfully.
            ComboConfig.Items.RemoveAt(ComboConfig.SelectedIndex)
            ComboConfig.SelectedIndex = 0
            m_bDontUpdateGrid = False
            CloseGridConfig()
        End If
    End Sub

    Private Sub BtnCloseConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCloseConfig.Click
        ' The guarded reset to item 0 avoids a second CloseGridConfig through the selection
        ' handler.
        m_bDontUpdateGrid = True
        ComboConfig.SelectedIndex = 0
        m_bDontUpdateGrid = False
        CloseGridConfig()
    End Sub

    ''' <summary>
    ''' Saves the grid under txtConfigName (replacing a configuration of that name); without a
    ''' name it asks for one.
    ''' </summary>
    Private Sub btnSaveConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveConfig.Click
        Dim strName As String = txtConfigName.Text.Trim
        ' The reserved from-element label cannot be used as a name, because selecting it would
        ' open the grid rather than load the saved configuration.
        If strName = "" Or strName = My.Resources.SN_CONFIGURATIONFROMELEMENT Then
            txtConfigName.Focus()
            Exit Sub
        End If

        Dim bSaved As Boolean
        ' An existing name is updated in place; a new name is added. Both store the
        ' single-placement flag with the rows.
        If DataUtils.HWConfigurationExist(strName) Then
            bSaved = DataUtils.UpdateHWConfiguration(strName, m_cHardware.Configurations, ToggleSinglePlacement.Checked)
        Else
            bSaved = DataUtils.SaveHWConfiguration(strName, m_cHardware.Configurations, ToggleSinglePlacement.Checked)
        End If
        ' After a failed save the combo is left unchanged.
        If Not bSaved Then Exit Sub

        m_bDontUpdateGrid = True
        ' The name is added once. It is then selected under the guard, so the combo shows it
        ' without reloading what was just saved.
        If Not ComboConfig.Items.Contains(strName) Then ComboConfig.Items.Add(strName)
        ComboConfig.SelectedItem = strName
        m_bDontUpdateGrid = False
    End Sub

    Private Sub ShowGridConfig(ByVal strName As String)
        ' Size(0, 0) lifts the maximum size, and the minimum keeps the current width at a height
        ' of 620, so the grid has room.
        Me.MaximumSize = New Size(0, 0)
        Me.MinimumSize = New Size(Me.Width, 620)
        Me.Height = 620
        ' The guard keeps SetGridValue and the combo handler from acting on the values written
        ' while the grid is built.
        m_bDontUpdateGrid = True
        initGridConfig()
        populateGridConfigs()
        SetItemsPositionForConfig()
        txtConfigName.Text = strName
        m_bDontUpdateGrid = False
        ' The active row is highlighted only after the guard is cleared and the grid is filled.
        HighlightActiveRow()
        GroupSaveConfig.Visible = False
        ' While the grid is open the tab-based editors are disabled, so the configurations are
        ' edited only through the grid.
        GroupPlacement.Enabled = False
        TabConfigs.Enabled = False
        BtnNewConf.Enabled = False
        BtnRemoveConf.Enabled = False
    End Sub

    ''' <summary>
    ''' Back to the tabs: one per configuration, each placed on its own.
    ''' </summary>
    Private Sub CloseGridConfig()
        ' Cell editors lie over the grid, so they are hidden before it goes.
        HideGridEditors()
        GroupConfig.Visible = False
        ' A stored top of 0 or less is taken as not set, and the group keeps its current place.
        If m_iGroupConfigTop > 0 Then GroupConfig.Top = m_iGroupConfigTop
        GroupSaveConfig.Visible = False
        txtConfigName.Text = ""
        For Each cConf As HWConfiguration In m_cHardware.Configurations
            cConf.NotInGrid = True
        Next

        ' The form's width fits the hardware panel plus a 10-pixel margin. When the tree is shown,
        ' the panel's left offset is added: Left 200 and Width 400 give 610 instead of 410.
        Dim nXMaxSize As Integer = PanelHW.Width + 10
        If m_bDisplayHWTree Then nXMaxSize = PanelHW.Left + PanelHW.Width + 10
        ' Equal minimum and maximum sizes fix the form's size, so it cannot be resized in tab
        ' mode.
        Me.MaximumSize = New System.Drawing.Size(nXMaxSize, GroupConfig.Location.Y + 60)
        Me.MinimumSize = New System.Drawing.Size(nXMaxSize, GroupConfig.Location.Y + 60)
        Me.Width = nXMaxSize
        Me.Height = GroupConfig.Location.Y + 60

        GroupPlacement.Enabled = True
        TabConfigs.Enabled = True
        BtnNewConf.Enabled = True
        ' The tabs are rebuilt from whatever configurations the grid left behind, and the first
        ' one fills the fields.
        RebuildConfigTabs()
        UpdateDialogByConfig(0)
        ResetApplyEnableState()
    End Sub

#End Region

#Region "Configuration files (Hardware\Data\Configurations)"

    Private Sub btnSaveAsConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAsConfig.Click
        ShowSaveConfig(False)
    End Sub

    Private Sub btnLoadConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadConfig.Click
        ShowSaveConfig(True)
    End Sub

    ''' <summary>
    ''' The files of configurations that panel placements use: item 0 is a new file (named in
    ''' txtNewConfigName), the others are the files there.
    ''' </summary>
    Private Sub ShowSaveConfig(ByVal bLoad As Boolean)
        ' The same panel serves loading and saving; btnOKSave_Click reads this flag to decide
        ' which one to do.
        m_bLoadConfigMode = bLoad
        DataUtils.populateComboNEWConfigNames(ComboLoadConfig)
        ' The panel opens on item 0, the new-file entry, with an empty name.
        ComboLoadConfig.SelectedIndex = 0
        txtNewConfigName.Text = ""
        ' When loading, the name can only come from picking an existing file in the combo.
        txtNewConfigName.Enabled = Not bLoad
        GroupSaveConfig.Visible = True
        GroupSaveConfig.BringToFront()
    End Sub

    Private Sub ComboLoadConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboLoadConfig.SelectedIndexChanged
        ' Item 0, or no selection, clears the name; any other item copies its text into the name
        ' box.
        If ComboLoadConfig.SelectedIndex <= 0 Then
            txtNewConfigName.Text = ""
        Else
            txtNewConfigName.Text = ComboLoadConfig.Text
        End If
    End Sub

    Private Sub btnOKSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOKSave.Click
        Dim strName As String = txtNewConfigName.Text.Trim
        ' An empty name does nothing, and the panel stays open.
        If strName = "" Then Exit Sub

        If m_bLoadConfigMode Then
            Dim strFile As String = Utils.GetLibraryFolder()
            ' A backslash is added only when missing: "C:\Lib" and "C:\Lib\" both lead to
            ' "C:\Lib\Hardware\Data\Configurations\Door.xmls" for the name "Door".
            If Not strFile.EndsWith("\") Then strFile &= "\"
            strFile &= "Hardware\Data\Configurations\" & strName & ".xmls"
            Dim cConfigs As ArrayList = DataUtils.getHWConfigurationSetting(strFile)
            ' An unreadable or empty file leaves the current configurations and the panel as they
            ' are.
            If cConfigs Is Nothing OrElse cConfigs.Count = 0 Then Exit Sub
            m_cHardware.Configurations = cConfigs
            m_bDontUpdateGrid = True
            ' The grid is refilled from the loaded list under the guard, so building it is not
            ' taken as cell edits.
            populateGridConfigs()
            txtConfigName.Text = strName
            m_bDontUpdateGrid = False
            HighlightActiveRow()
            ResetApplyEnableState()
            RefreshPreview()
        Else
            ' For an existing file, any answer but Yes (No or Cancel) keeps the panel open and
            ' nothing is written.
            If DataUtils.DoesHWConfigurationExist(strName) Then
                ' The resource text carries a %s placeholder, which is replaced by the name.
                Dim strMsg As String = My.Resources.SN_REPLACE_HWCONFIG.Replace("%s", strName)
                If MessageBox.Show(strMsg, "Jalsario Engineering", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            End If
            ' A failed save keeps the panel open with the name still there.
            If Not DataUtils.SaveHWConfigurationSetting(strName, m_cHardware.Configurations, ToggleSinglePlacement.Checked) Then Exit Sub
        End If

        ' Reached only after a successful load or save, so the panel closes on success only.
        GroupSaveConfig.Visible = False
        txtNewConfigName.Text = ""
    End Sub

    Private Sub btnCancelSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelSave.Click
        ' Closes the panel without loading or saving anything.
        GroupSaveConfig.Visible = False
        txtNewConfigName.Text = ""
    End Sub

#End Region

#Region "Grid of configurations"

    Private Sub btnAddNewRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRecord.Click
        ' Without a current cell the new record copies the last configuration; with an empty list
        ' it starts from a default configuration.
        Dim iRow As Integer = GridRow()
        If iRow < 0 Then iRow = m_cHardware.Configurations.Count - 1
        Dim cNew As HWConfiguration
        ' The copy constructor clones the chosen row, so the new record starts with that row's
        ' values.
        If iRow >= 0 Then cNew = New HWConfiguration(m_cHardware.Item(iRow)) Else cNew = New HWConfiguration
        cNew.NotInGrid = False
        ' Rows follow the list, so the new record is the last row, and RefreshGrid selects it.
        m_cHardware.Configurations.Add(cNew)
        RefreshGrid(m_cHardware.Configurations.Count - 1)
    End Sub

    Private Sub btnRemoveRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveRecord.Click
        Dim iRow As Integer = GridRow()
        ' A grid keeps at least one configuration.
        If iRow < 0 Or m_cHardware.Configurations.Count <= 1 Then Exit Sub
        m_cHardware.Configurations.RemoveAt(iRow)
        ' The selection stays at the same index, or moves to the new last row: removing row 2 of 3
        ' leaves 2 rows and selects row 1.
        RefreshGrid(Math.Min(iRow, m_cHardware.Configurations.Count - 1))
    End Sub

    ''' <summary>The row of the current cell; rows follow the configuration list.</summary>
    Private Function GridRow() As Integer
        ' Returns -1 when no cell is current; the callers test for this.
        If GridConfig.CurrentCell Is Nothing Then Return -1
        Return GridConfig.CurrentCell.RowIndex
    End Function

    Private Sub RefreshGrid(ByVal iSelectRow As Integer)
        ' Repopulating can move cells, so editors are hidden first, otherwise they would sit over
        ' the wrong row.
        HideGridEditors()
        m_bDontUpdateGrid = True
        populateGridConfigs()
        ' The row is selected only when it exists after repopulating; otherwise the grid's own
        ' selection is left.
        If iSelectRow >= 0 And iSelectRow < GridConfig.Rows.Count Then
            ' Setting CurrentCell runs while the guard is still on, so it cannot trigger the
            ' write-back of an edit.
            GridConfig.CurrentCell = GridConfig.Rows(iSelectRow).Cells(0)
        End If
        m_bDontUpdateGrid = False
        HighlightActiveRow()
        ResetApplyEnableState()
    End Sub

    ''' <summary>
    ''' Lays the editor of the clicked cell's column over the cell: thickness, length, mode and
    ''' step have their combo, the hardware its picker, the rotation its button.
    ''' </summary>
    Private Sub GridConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridConfig.Click
        ' Every click first hides the editor of the previous cell, so only one editor is shown at
        ' a time.
        HideGridEditors()
        If GridConfig.CurrentCell Is Nothing Then Exit Sub
        Dim iRow As Integer = GridConfig.CurrentCell.RowIndex
        Dim iCol As Integer = GridConfig.CurrentCell.ColumnIndex
        ' Grid rows and the configuration list share indices, so the row index picks the
        ' configuration.
        Dim cConf As HWConfiguration = m_cHardware.Item(iRow)
        If cConf Is Nothing Then Exit Sub

        Dim ctl As Control = Nothing
        ' Filling an editor's value would raise its change events; the guard keeps SetGridValue
        ' from writing that back as an edit.
        m_bDontUpdateGrid = True
        Select Case GridConfig.Columns(iCol).Name
            Case "Thickness"
                ' Thickness and length take the cell's displayed text, so labels such as SN_ALL or
                ' SN_ENDOFPANEL show as they are; mode and step come from the configuration
                ' itself.
                ComboTh.Text = GridConfig.CurrentCell.Value
                ctl = ComboTh
            Case "Length"
                ComboLen.Text = GridConfig.CurrentCell.Value
                ctl = ComboLen
            Case "Mode"
                ComboCMode.SelectedIndex = cConf.Mode
                ctl = ComboCMode
            Case "Step"
                ComboCStep.Text = cConf.StepDist
                ctl = ComboCStep
            Case "HWName"
                ctl = btnSelectHW
            Case "Rotation"
                ctl = btnRot
        End Select
        m_bDontUpdateGrid = False
        ' Columns not listed above have no editor, and the click ends after hiding the others.
        If ctl Is Nothing Then Exit Sub

        Dim rect As Rectangle = GridConfig.GetCellDisplayRectangle(iCol, iRow, False)
        ' The cell rectangle is in grid coordinates, so it goes to screen coordinates and then to
        ' the form's client area, where the editors sit.
        ctl.Location = Me.PointToClient(GridConfig.PointToScreen(rect.Location))
        ctl.Width = rect.Width
        ' The Tag ties the editor to its row, and SetGridValue reads it to find the configuration
        ' to change.
        ctl.Tag = iRow
        ctl.Visible = True
        ctl.BringToFront()
        ctl.Focus()
    End Sub

    Private Sub HideGridEditors()
        btnRot.Visible = False
        btnSelectHW.Visible = False
        ComboCMode.Visible = False
        ComboCStep.Visible = False
        ComboTh.Visible = False
        ComboLen.Visible = False
    End Sub

    ''' <summary>
    ''' Writes an edited cell into the configuration of the editor's row and hides the editor.
    ''' </summary>
    Private Sub SetGridValue(ByVal ctl As Control, ByVal setValue As Action(Of HWConfiguration))
        ' Only a visible editor holding a row in its Tag, with the guard off, writes a value.
        If m_bDontUpdateGrid Or Not ctl.Visible Or ctl.Tag Is Nothing Then Exit Sub
        Dim cConf As HWConfiguration = m_cHardware.Item(CInt(ctl.Tag))
        ' The editor is hidden before the write, so any further event from it stops at the Visible
        ' check.
        ctl.Visible = False
        If cConf Is Nothing Then Exit Sub
        setValue(cConf)
        ' Repopulates the grid and reselects the edited row, so the changed value shows at once.
        RefreshGrid(CInt(ctl.Tag))
    End Sub

    Private Sub ComboCMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCMode.SelectedIndexChanged
        ' A cleared selection (-1) is ignored.
        If ComboCMode.SelectedIndex < 0 Then Exit Sub
        SetGridValue(ComboCMode, Sub(c) c.Mode = ComboCMode.SelectedIndex)
    End Sub

    Private Sub ComboCStep_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCStep.Validated
        ' Validated fires when focus leaves the combo, so the step is written once editing ends,
        ' not on each key.
        SetGridValue(ComboCStep, Sub(c) c.StepDist = NumericValue(ComboCStep.Text))
    End Sub

    Private Sub ComboTh_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboTh.KeyPress
        ' Enter moves focus back to the grid, which makes the combo lose focus and run Validated,
        ' which writes the value.
        If NumericKeyPress(e, ComboTh.Text) Then GridConfig.Focus()
    End Sub

    ''' <summary>Thickness: SN_ALL (or 0) fits every thickness.</summary>
    Private Sub ComboTh_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTh.Validated
        ' The label SN_ALL is stored as 0. Any other text goes through NumericValue, so text that
        ' is not a number also gives 0.
        SetGridValue(ComboTh, Sub(c) c.Thickness = If(ComboTh.Text = My.Resources.SN_ALL, 0, NumericValue(ComboTh.Text)))
    End Sub

    Private Sub ComboLen_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboLen.KeyPress
        If NumericKeyPress(e, ComboLen.Text) Then GridConfig.Focus()
    End Sub

    ''' <summary>Length: SN_ENDOFPANEL (or 0) fits every panel length.</summary>
    Private Sub ComboLen_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboLen.Validated
        SetGridValue(ComboLen, Sub(c)
                                   Dim dLen As Double = NumericValue(ComboLen.Text)
                                   ' The label SN_ENDOFPANEL, or any value of 0 or less, is stored
                                   ' as Hardware.MAXLEN; "0" gives MAXLEN, while "850" gives 850.
                                   If ComboLen.Text = My.Resources.SN_ENDOFPANEL Or dLen <= 0 Then dLen = Global.SollaTra.Hardware.MAXLEN
                                   c.Length = dLen
                               End Sub)
    End Sub

    Private Sub btnRot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRot.Click
        ' From the grid a rotation is always about z, and with Nothing as the button no turn count
        ' is kept.
        SetGridValue(btnRot, Sub(c) RotateConfig(c, 3, Nothing))
    End Sub

    Private Sub btnSelectHW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectHW.Click
        ' The grid is refreshed even when the picker closes without a pick; the row then keeps its
        ' old hardware.
        SetGridValue(btnSelectHW, Sub(c) PickHardware(c))
    End Sub

#End Region

End Class
