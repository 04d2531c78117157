Option Strict Off
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' The helpers of the placement dialog that its Load, edit and configuration code call: the
''' combos' contents, the fields shown for each mode, the calculated values and the grid of
''' configurations.
''' </summary>
Partial Public Class dlgHWPlacement
    Inherits System.Windows.Forms.Form

#Region "Combos"

    ''' <summary>
    ''' Item 0 is "no configuration", then the configurations saved in the library.
    ''' </summary>
    Private Sub initComboConfig()
        ComboConfig.Items.Clear()
        ComboConfig.Items.Add(My.Resources.SN_NOCONFIG)
        DataUtils.populateComboConfigNames(ComboConfig)
        ComboConfig.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The steps of the library (Hardware\Data\Steps.dat) for the step combos.
    ''' </summary>
    Private Sub initComboSteps()
        DataUtils.populateComboSteps(ComboStep)
        DataUtils.populateComboSteps(ComboCStep)
    End Sub

    ''' <summary>
    ''' Shows the hardware's current settings (type, drilling, height) for a new placement.
    ''' </summary>
    Private Sub getSettings(ByVal cConf As HWConfiguration)
        m_bDontUpdateItems = True
        ComboHWType.SelectedIndex = m_cHardware.TypeOfHardware
        ToggleDrill.Checked = m_cHardware.ApplyDrills
        txtConfZ.Text = cConf.ZPosition
        m_bDontUpdateItems = False
    End Sub

#End Region

#Region "Mode and values"

    ''' <summary>
    ''' Shows the input and the calculated fields of the selected mode: 0 step given, 1 centred,
    ''' 2 step from the start and end distances, 3 minimum step, 4 number of elements given.
    ''' </summary>
    Private Sub ComboMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMode.SelectedIndexChanged
        If m_cHardware Is Nothing Then Exit Sub
        Dim iMode As Integer = ComboMode.SelectedIndex
        If iMode < 0 Then Exit Sub

        Dim cConfig As HWConfiguration = m_cHardware.Item(TabConfigs.SelectedIndex)
        ' While the form fills its combos (m_bOnInit) the configuration keeps its own mode.
        Dim bUpdate As Boolean = Not m_bDontUpdateItems And Not m_bOnInit And cConfig IsNot Nothing
        If bUpdate Then cConfig.Mode = iMode

        txtD0.Visible = (iMode <> 1)
        txtCalcD0.Visible = (iMode = 1)
        txtD1.Visible = (iMode >= 2)
        txtCalcD1.Visible = (iMode < 2)
        ComboStep.Visible = (iMode <> 2 And iMode <> 4)
        txtStep.Visible = (iMode = 2 Or iMode = 4)
        ToggleOptimize.Visible = (iMode < 2)
        lblOptimize.Visible = (iMode < 2)
        If iMode >= 2 Then ToggleOptimize.Checked = False
        txtN.Visible = Not ToggleOptimize.Checked
        txtCalcN.Visible = ToggleOptimize.Checked

        Select Case iMode
            Case 0 : PicPreview.Image = My.Resources.Mode0
            Case 1 : PicPreview.Image = My.Resources.Mode1
            Case 2 : PicPreview.Image = My.Resources.Mode2
            Case 3 : PicPreview.Image = My.Resources.Mode3
            Case 4 : PicPreview.Image = My.Resources.Mode4
        End Select

        If bUpdate Then UpdateItemValues(cConfig)
    End Sub

    ''' <summary>
    ''' Calculates the configuration on the panel length and shows the calculated values.
    ''' </summary>
    Private Sub UpdateItemValues(ByVal cConfig As HWConfiguration)
        If cConfig Is Nothing Then Exit Sub
        If m_dPanelLength > 0 Then cConfig.Length = m_dPanelLength
        If cConfig.CalculateValues(m_dPanelLength) Then
            LblStatus.Text = ""
        Else
            LblStatus.Text = "!"
        End If

        Dim iPrecision As Integer = m_cHardware.ICPrecision
        txtCalcD0.Text = Math.Round(cConfig.StartDistance, iPrecision)
        txtCalcD1.Text = Math.Round(cConfig.EndDistance, iPrecision)
        txtCalcN.Text = cConfig.Elements
        Select Case cConfig.Mode
            Case 2 : txtStep.Text = Math.Round(cConfig.StepDist, iPrecision)
            Case 3, 4 : txtStep.Text = Math.Round(cConfig.StepCalculated, iPrecision)
        End Select
    End Sub

    ''' <summary>
    ''' Apply is enabled again once something changed after the last apply.
    ''' </summary>
    Private Sub ResetApplyEnableState()
        btnApply.Enabled = True
    End Sub

#End Region

#Region "Grid of configurations"

    ''' <summary>
    ''' Columns of the grid: thickness, length along the placement axis, mode, step, start and end
    ''' distance, elements, hardware and rotation.
    ''' </summary>
    Private Sub initGridConfig()
        GridConfig.Rows.Clear()
        GridConfig.Columns.Clear()
        GridConfig.AllowUserToAddRows = False
        GridConfig.AllowUserToDeleteRows = False
        GridConfig.ReadOnly = True
        GridConfig.RowHeadersVisible = False
        GridConfig.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        GridConfig.Columns.Add("Thickness", "Th")
        GridConfig.Columns.Add("Length", "L")
        GridConfig.Columns.Add("Mode", "Mode")
        GridConfig.Columns.Add("Step", "Step")
        GridConfig.Columns.Add("StartDist", "D0")
        GridConfig.Columns.Add("EndDist", "D1")
        GridConfig.Columns.Add("Elements", "N")
        GridConfig.Columns.Add("HWName", "HW")
        GridConfig.Columns.Add("Rotation", "Rot")
        If m_cHardware.AxDirection = 1 Then
            GridConfig.Columns(1).HeaderCell.Style.BackColor = Color.Pink
        Else
            GridConfig.Columns(1).HeaderCell.Style.BackColor = Color.PaleGreen
        End If
    End Sub

    ''' <summary>
    ''' One row per configuration, in the order of the configuration list.
    ''' </summary>
    Private Sub populateGridConfigs()
        GridConfig.Rows.Clear()
        For i As Integer = 0 To m_cHardware.Configurations.Count - 1
            Dim cConf As HWConfiguration = m_cHardware.Item(i)
            Dim strTh As String = If(cConf.Thickness = 0, My.Resources.SN_ALL, CStr(cConf.Thickness))
            Dim strLen As String = If(cConf.Length >= Global.SollaTra.Hardware.MAXLEN, My.Resources.SN_ENDOFPANEL, CStr(cConf.Length))
            Dim strMode As String = ""
            If cConf.Mode >= 0 And cConf.Mode < ComboCMode.Items.Count Then strMode = ComboCMode.Items(cConf.Mode)
            Dim strRot As String = cConf.RotationX & ";" & cConf.RotationY & ";" & cConf.RotationZ & ";" & cConf.AngleRotation
            GridConfig.Rows.Add(strTh, strLen, strMode, cConf.StepDist, cConf.StartDistance, cConf.EndDistance, cConf.Elements, cConf.HWName, strRot)
        Next
    End Sub

    ''' <summary>
    ''' Grid layout: the configuration group is shown over the placement fields.
    ''' </summary>
    Private Sub SetItemsPositionForConfig()
        ' Laid over the placement fields; its own place (the bottom of the form, which sets the
        ' form's height without the grid) is restored when the grid closes.
        If m_iGroupConfigTop = 0 Then m_iGroupConfigTop = GroupConfig.Top
        GroupConfig.Top = PanelHW.Top + PanelPlacement.Top
        GroupConfig.Visible = True
        GroupConfig.BringToFront()
        txtConfigName.Text = ComboConfig.Text
    End Sub

    Private m_iGroupConfigTop As Integer

    ''' <summary>
    ''' Marks the row of the configuration that was placed on the panel.
    ''' </summary>
    Private Sub HighlightActiveRow()
        Dim iActive As Integer = m_cHardware.ConfigurationIndex
        For i As Integer = 0 To GridConfig.Rows.Count - 1
            If i = iActive Then
                GridConfig.Rows(i).DefaultCellStyle.BackColor = Color.LightYellow
            Else
                GridConfig.Rows(i).DefaultCellStyle.BackColor = Color.White
            End If
        Next
    End Sub

#End Region

End Class
