' Drives a dialog that places hardware items on a panel, either from a chosen vertex along the X
' or Y axis or along an edge face. The host sets the write-only properties before showing the
' dialog. Load then restores the saved position, lays out the optional tree, fills the combos
' while m_bOnInit mutes the change handlers, and copies either a new configuration or the edited
' ones into the fields. The vertex, face and axis handlers keep AxDirection, m_dPanelLength and
' the X/Y expressions consistent, then recompute the configuration of the selected tab. Closing
' may place the components, releases the hardware object and saves the position and the BOM
' toggle.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Eyeshot.Translators
Imports devDept
Imports System.Linq

Imports Infragistics.Win.UltraWinTree
Imports GARDENIADrill
Imports SollaTra.Utils
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class dlgHWPlacement

    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' Called before InitializeComponent, so whatever it sets is already in effect while the
        ' controls are built.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The write-only properties only store their value in a field, and Load reads those fields, so
    ''' the host must set them before the form is shown. Hardware in particular is dereferenced
    ''' throughout Load and the handlers without a null check.
    ''' </summary>
    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal Value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = Value
        End Set
    End Property
    Public WriteOnly Property TreeShapeToAnalize() As Object
        Set(ByVal Value As Object)
            m_objTShapeToAnalyze = Value
        End Set
    End Property
    Public WriteOnly Property OnEdit() As Boolean
        Set(ByVal Value As Boolean)
            m_bOnEdit = Value
        End Set
    End Property
    Public WriteOnly Property DisplayHWTree() As Boolean
        Set(ByVal Value As Boolean)
            m_bDisplayHWTree = Value
        End Set
    End Property
    Public WriteOnly Property Hardware() As Hardware
        Set(ByVal Value As Hardware)
            m_cHardware = Value
        End Set
    End Property
#End Region
#Region "Form Events"
    Private Sub dlgForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub
    ''' <summary>
    ''' set the window in the center of the application window
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDialogPosition()

        ' Any failure, such as ICBaseApp not having been set, is swallowed and the dialog keeps
        ' its current position.
        Try
            Dim ICFrm As interop.ValvaVik.IZFrame
            ICFrm = m_cIZBaseApp.Frame
            Dim mlngLeft As Integer, mlngRight As Integer, mlngTop As Integer, mlngBottom As Integer
            ' The rectangle comes back in the order left, bottom, right, top, and the vertical
            ' test below keeps a Top only when it lies between mlngBottom and mlngTop.
            ICFrm.GetWindowRect(mlngLeft, mlngBottom, mlngRight, mlngTop)
            Dim lngLeft As Integer = Me.Left
            Dim lngTop As Integer = Me.Top

            ' Only the dialog's left and top edges are tested, so a dialog that starts inside the
            ' frame but runs past its far side stays where it is. Example: with a frame from 0 to
            ' 1000, a width of 400 and Left 1200, Left becomes (0 + 1000) / 2 - 200 = 300.
            If lngLeft < mlngLeft Or lngLeft > mlngRight Then
                lngLeft = CInt(((mlngLeft + mlngRight) / 2) - (Me.Width / 2))
            End If
            If lngTop > mlngTop Or lngTop < mlngBottom Then
                lngTop = CInt(((mlngTop + mlngBottom) / 2) - (Me.Height / 2))
            End If

            Me.Left = lngLeft
            Me.Top = lngTop
        Catch ex As Exception
        End Try
    End Sub
    Private Sub dlgHWPlacement_Load(sender As Object, e As EventArgs) Handles Me.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        Me.KeyPreview = True
        ' The last position is read from the per-user VB settings store, with the current position
        ' as the default, and SetDialogPosition then re-centres the dialog if that position falls
        ' outside the host frame. AddToBOM defaults to 1, which converts to checked.
        Me.Top = Val(GetSetting("JalsarioEng-HWPlacement", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioEng-HWPlacement", "Dialog", "Left", Me.Left))
        ToggleAddToBOM.Checked = GetSetting("JalsarioEng-HWPlacement", "Dialog", "AddToBOM", 1)
        SetDialogPosition()
        Try

            ' While m_bOnInit is True the face, vertex and axis handlers return at once, so
            ' filling the combos and checking the radio buttons below recomputes nothing.
            m_bOnInit = True

            ImageListTree.Images.Add("0", My.Resources.panelferramenta)

            ComboHWType.Items.Add(My.Resources.SN_HWTYPE_STRUCTURAL)
            ComboHWType.Items.Add(My.Resources.SN_HWTYPE_COSMETIC)
            ComboHWType.SelectedIndex = 0


            initComboConfig()

            ' The parameter and edge-origin groups are moved onto the vertex-origin group's
            ' location, so toggling visibility swaps which of them shows in the same place.
            GroupParameters.Location = New Point(GroupOriginVertex.Location.X, GroupOriginVertex.Location.Y)
            GroupOriginEdge.Location = New Point(GroupOriginVertex.Location.X, GroupOriginVertex.Location.Y)
            Dim getMinWidth As Integer = PanelHW.Width + 10
            MinimumSize = New Size(Me.Width, getMinWidth)
            Me.Height = GroupConfig.Location.Y + 60
            ' With a tree, the form widens to the right edge of PanelHW plus 10, and its width may
            ' later shrink to getMinWidth but not grow. Without a tree, the panel moves to the
            ' top-left corner and only 25 pixels of extra width are allowed. In both cases the
            ' height is fixed at its current value.
            If m_bDisplayHWTree And Not (m_objTShapeToAnalyze Is Nothing) Then
                If populateTreeHW() Then
                    Dim dNewWidth As Double = PanelHW.Left + PanelHW.Width + 10

                    TreeHW.Visible = True
                    Me.Width = dNewWidth
                    btnApply.Image = My.Resources.applay_32

                    MaximumSize = New Size(dNewWidth, Me.Height)
                    MinimumSize = New Size(getMinWidth, Me.Height)

                Else
                    ' A shape that yields no tree ends the dialog with a message, and Exit Sub
                    ' skips the rest of the setup.
                    Me.Close()
                    MessageBox.Show(My.Resources.SN_WRONGSELECTIONFOREDIT, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                TreeHW.Visible = False
                PanelHW.Location = New Point(1, 1)
                GroupConfig.Location = New Point(1, GroupConfig.Location.Y)
                Me.Width = getMinWidth

                MaximumSize = New Size(getMinWidth + 25, Me.Height)
                MinimumSize = New Size(getMinWidth, Me.Height)
                GroupConfig.Width = getMinWidth - 10
            End If

            If Not m_cHardware.PlacementOnEdge Then  ' SOLO ANGOLO
                Dim iVertex As Integer
                ' The loop bound is inclusive, so NumOfVertices 3 gives the items 0 to 3. The item
                ' index equals the vertex number, which ComboVertex_SelectedIndexChanged relies on
                ' when it copies SelectedIndex into SelectedVertex.
                For iVertex = 0 To m_cHardware.NumOfVertices
                    ComboVertex.Items.Add(iVertex.ToString.Trim)
                Next

                ComboVertex.Text = m_cHardware.SelectedVertex

                ' AxDirection 1 means placement along X using LenX, and any other value means Y
                ' using LenY. m_dPanelLength is later copied into the configuration's Length.
                If m_cHardware.AxDirection = 1 Then
                    OptDirectionX.Checked = True
                    m_dPanelLength = m_cHardware.LenX
                Else
                    OptDirectionY.Checked = True
                    m_dPanelLength = m_cHardware.LenY
                End If

                tsLblMaxX.Text = "Max X: " & Math.Round(m_cHardware.LenX, 3)
                tsLblMaxY.Text = "Max Y: " & Math.Round(m_cHardware.LenY, 3)

            Else
                ' Edge placement hides the vertex controls and the parameters toggle. The faces
                ' are listed from 0 to NumOfEdgeFaces inclusive, and the usable length is always
                ' LenY.
                GroupSelectConfig.Enabled = False
                GroupOriginEdge.Visible = True
                GroupOriginVertex.Visible = False
                ToggleParams.Visible = False

                Dim iFace As Integer
                For iFace = 0 To m_cHardware.NumOfEdgeFaces
                    ComboFace.Items.Add(iFace.ToString.Trim)
                Next

                ComboFace.Text = m_cHardware.SelectedEdgeFace

                txtOffset.Text = Math.Round(m_cHardware.BorderOffset, m_cHardware.ICPrecision)

                m_dPanelLength = m_cHardware.LenY
                tsLblMaxX.Text = ""
                tsLblMaxY.Text = "Max Len: " & Math.Round(m_cHardware.LenY, 3)

                If m_cHardware.PlacementOnCurvedEdge Then
                    btnSwitchToFace.Visible = False

                End If

            End If
            TabConfigs.Visible = True

            ' Both mode combos get the same five entries and start at the first. The index is the
            ' mode number, since HWConfiguration.Mode is later assigned to SelectedIndex.
            ComboMode.Items.Clear()
            ComboMode.Items.Add(My.Resources.SN_MODE1)
            ComboMode.Items.Add(My.Resources.SN_MODE2)
            ComboMode.Items.Add(My.Resources.SN_MODE3)
            ComboMode.Items.Add(My.Resources.SN_MODE4)
            ComboMode.Items.Add(My.Resources.SN_MODE5)
            ComboMode.SelectedIndex = 0

            ComboCMode.Items.Clear()

            ComboCMode.Items.Add(My.Resources.SN_MODE1)
            ComboCMode.Items.Add(My.Resources.SN_MODE2)
            ComboCMode.Items.Add(My.Resources.SN_MODE3)
            ComboCMode.Items.Add(My.Resources.SN_MODE4)
            ComboCMode.Items.Add(My.Resources.SN_MODE5)
            ComboCMode.SelectedIndex = 0

            initComboSteps()

            ComboTh.Items.Add(My.Resources.SN_ALL)


            ComboLen.Items.Add(My.Resources.SN_ENDOFPANEL)

            ' From here on, the change handlers are live.
            m_bOnInit = False
            Dim cConf As HWConfiguration

            ' Every path below leaves cConf as the first configuration, and its positional
            ' parameter is applied again after the branches.
            cConf = m_cHardware.Configurations(0)
            ' For a new placement, getSettings receives the first configuration before its fields
            ' are copied into the controls. m_bDontUpdateItems is held while the fields are filled
            ' and is cleared before the positional parameter is looked up from the element's
            ' library directory and file.
            If Not m_bOnEdit Then
                If Not m_cHardware.PlacementOnEdge Then
                    ComboApplyTo.Visible = True
                    ComboApplyTo.SelectedIndex = 0
                End If
                getSettings(cConf)
                m_bDontUpdateItems = True
                cConf.NotInGrid = True
                ' Length follows the axis chosen above.
                cConf.Length = m_dPanelLength

                ComboMode.SelectedIndex = cConf.Mode

                txtN.Text = cConf.Elements
                txtD1.Text = Math.Round(cConf.EndDistance, m_cHardware.ICPrecision)
                txtHWName.Text = cConf.HWName
                txtHWName.Tag = cConf.HWFileName
                txtLibrary.Text = cConf.HWDir
                txtLibrary.Tag = cConf.HWDir

                txtOffsetCnt.Text = Math.Round(cConf.OffsetFromCenter, m_cHardware.ICPrecision)
                m_bDontUpdateItems = False
                cConf.PositionalParam = DataUtils.GetPositionalParam(cConf.HWDir, cConf.HWFileName)

                ' The positional parameter is applied to the hardware before the start distance
                ' and step are shown.
                m_cHardware.SetParametricalPosition(cConf.PositionalParam)
                txtD0.Text = Math.Round(cConf.StartDistance, m_cHardware.ICPrecision)
                ComboStep.Text = Math.Round(cConf.StepDist, m_cHardware.ICPrecision)
                ToggleOptimize.Checked = cConf.Optimized
                ' Called directly because assigning a SelectedIndex equal to the current one
                ' raises no SelectedIndexChanged, so the handler would otherwise not run when the
                ' stored mode is 0.
                ComboMode_SelectedIndexChanged(Nothing, Nothing)
                If m_cHardware.OnOppositeSideEnabled Then
                    ToggleOppositeSide.Enabled = True
                End If
            Else
                Dim sLibraryFolder As String
                Dim sHWElementsDir As String
                Dim lngI As Integer
                Dim cConfig As HWConfiguration

                ' When editing, vertex and face are locked and the preview toggle is checked, with
                ' m_bOnInit raised around these assignments. AddToBOM comes from the hardware
                ' instead of the saved setting.
                m_bOnInit = True
                ComboVertex.Enabled = False
                TogglePreview.Checked = True
                ComboFace.Enabled = False
                m_bOnInit = False
                ToggleAddToBOM.Checked = m_cHardware.AddToBOM


                If m_cHardware.Configurations.Count > 1 Then

                    ' Model files are expected under library\Hardware\Models\HWDir\HWFileName, and
                    ' a missing one is written back with SaveHWElementInLibrary. The trailing
                    ' backslash is added only when absent, so "Lib" and "Lib\" give the same path.
                    sLibraryFolder = GetLibraryFolder()
                    If Not sLibraryFolder.EndsWith("\") Then
                        sLibraryFolder = sLibraryFolder & "\"
                    End If
                    sHWElementsDir = sLibraryFolder & "Hardware\Models\"

                    For lngI = 0 To m_cHardware.Configurations.Count - 1
                        cConfig = DirectCast(m_cHardware.Configurations(lngI), HWConfiguration)


                        If Not My.Computer.FileSystem.FileExists(sHWElementsDir & cConfig.HWDir & "\" & cConfig.HWFileName) Then
                            m_cHardware.SaveHWElementInLibrary(cConfig.HWDir, cConfig.HWFileName)
                        End If
                    Next

                    cConf = DirectCast(m_cHardware.Configurations(0), HWConfiguration)
                    ' A first configuration that is in the grid switches the dialog to grid mode.
                    ' MaximumSize (0, 0) removes the size limit, the height becomes at least 620,
                    ' and m_bDontUpdateGrid is held while the grid is built and filled.
                    If Not cConf.NotInGrid Then
                        MaximumSize = New Size(0, 0)

                        MinimumSize = New Size(Me.Width, 620)
                        Me.Height = 620

                        m_bDontUpdateGrid = True
                        initGridConfig()
                        populateGridConfigs()


                        ' The entry is inserted at index 1 only when it is absent, so a repeated
                        ' load does not add it twice.
                        If Not ComboConfig.Items.Contains(My.Resources.SN_CONFIGURATIONFROMELEMENT) Then ComboConfig.Items.Insert(1, My.Resources.SN_CONFIGURATIONFROMELEMENT)
                        ComboConfig.SelectedItem = My.Resources.SN_CONFIGURATIONFROMELEMENT

                        ToggleSinglePlacement.Checked = Not m_cHardware.GridMultiPlacement
                        m_bDontUpdateGrid = False
                    Else
                        ' Otherwise each extra configuration gets its own tab after the existing
                        ' first tab, so the tab index matches the configuration index the handlers
                        ' use. In VB, + binds tighter than &, so lngI + 1 is summed first: three
                        ' configurations give tabs numbered 2 and 3.
                        For lngI = 1 To m_cHardware.Configurations.Count - 1
                            Dim cConfItem As HWConfiguration = m_cHardware.Configurations(lngI)
                            TabConfigs.TabPages.Add(My.Resources.SN_CONF & " " & lngI + 1)

                        Next
                        BtnRemoveConf.Enabled = True
                        UpdateDialogByConfig(0)

                    End If

                Else
                    m_bDontUpdateItems = True
                    ComboHWType.SelectedIndex = m_cHardware.TypeOfHardware
                    ' Modes 0 to 3 differ in which values go to computed (txtCalc) fields and
                    ' which go to entered ones, and mode 2 shows "Auto" for the step. Mode 4 has
                    ' no case and leaves these fields as they are.
                    Select Case cConf.Mode
                        Case 0
                            txtCalcD1.Text = Math.Round(cConf.EndDistance, m_cHardware.ICPrecision)
                            txtD0.Text = Math.Round(cConf.StartDistance, m_cHardware.ICPrecision)
                            ComboStep.Text = Math.Round(cConf.StepDist, m_cHardware.ICPrecision)
                        Case 1
                            txtCalcD0.Text = Math.Round(cConf.StartDistance, m_cHardware.ICPrecision)
                            txtCalcD1.Text = Math.Round(cConf.EndDistance, m_cHardware.ICPrecision)
                            ComboStep.Text = Math.Round(cConf.StepDist, m_cHardware.ICPrecision)
                        Case 2
                            txtStep.Text = "Auto"
                            txtD0.Text = Math.Round(cConf.StartDistance, m_cHardware.ICPrecision)
                            txtD1.Text = Math.Round(cConf.EndDistance, m_cHardware.ICPrecision)
                        Case 3
                            ComboStep.Text = Math.Round(cConf.StepDist, m_cHardware.ICPrecision)
                            txtD0.Text = Math.Round(cConf.StartDistance, m_cHardware.ICPrecision)
                            txtD1.Text = Math.Round(cConf.EndDistance, m_cHardware.ICPrecision)
                    End Select
                    ' An optimized configuration shows its element count as a computed value
                    ' rather than an entered one.
                    If cConf.Optimized Then
                        txtCalcN.Text = cConf.Elements
                    Else
                        txtN.Text = cConf.Elements

                    End If

                    txtOffsetCnt.Text = Math.Round(cConf.OffsetFromCenter, m_cHardware.ICPrecision)
                    txtConfZ.Text = cConf.ZPosition

                    sLibraryFolder = GetLibraryFolder()
                    If Not sLibraryFolder.EndsWith("\") Then
                        sLibraryFolder = sLibraryFolder & "\"
                    End If
                    sHWElementsDir = sLibraryFolder & "Hardware\Models\"

                    If Not My.Computer.FileSystem.FileExists(sHWElementsDir & cConf.HWDir & "\" & cConf.HWFileName) Then
                        m_cHardware.SaveHWElementInLibrary(cConf.HWDir, cConf.HWFileName)
                    End If
                    txtHWName.Text = cConf.HWName
                    txtHWName.Tag = cConf.HWFileName
                    txtLibrary.Text = cConf.HWDir
                    txtLibrary.Tag = cConf.HWDir

                    ToggleOptimize.Checked = cConf.Optimized

                    ComboMode.SelectedIndex = cConf.Mode
                    ComboMode_SelectedIndexChanged(Nothing, Nothing)


                    m_bDontUpdateItems = False

                End If

            End If
            ' For a new placement, the first configuration's parameter is applied and its item
            ' values are recomputed before the shared display step.
            If Not m_bOnEdit Then
                m_cHardware.SetParametricalPosition(m_cHardware.Configurations(0).PositionalParam)

                UpdateItemValues(m_cHardware.Configurations(0))
            End If
            ' Applies the first configuration's positional parameter on every path, then shows the
            ' X and Y expressions in readable form and the position rounded to ICPrecision.
            m_cHardware.SetParametricalPosition(cConf.PositionalParam)
            ' DISPLAY INITIAL VALUE

            Dim stringParam As String = m_cHardware.GetParamExpression_X()
            TxtParamX.Text = m_cHardware.ConvertExpressionToReadable(stringParam)

            stringParam = m_cHardware.GetParamExpression_Y()
            txtParamY.Text = m_cHardware.ConvertExpressionToReadable(stringParam)

            txtX.Text = Math.Round(m_cHardware.PosX, m_cHardware.ICPrecision)
            txtY.Text = Math.Round(m_cHardware.PosY, m_cHardware.ICPrecision)
            txtZ.Text = Math.Round(m_cHardware.PosZ, m_cHardware.ICPrecision)

            LblStatus.Text = ""

        Catch ex As Exception
            ' Any failure during setup shows the full exception text and leaves the dialog open
            ' with whatever was filled so far.
            MessageBox.Show(ex.ToString, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub dlgHWPlacement_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        ' These controls are hidden as soon as a resize of the form begins.
        btnRot.Visible = False
        btnSelectHW.Visible = False
        ComboCMode.Visible = False
        ComboCStep.Visible = False
        ComboTh.Visible = False
        ComboLen.Visible = False
    End Sub
    Private Sub dlgHWPlacement_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Without hardware, nothing is placed or released, and the position and BOM toggle are not
        ' saved.
        If m_cHardware Is Nothing Then Exit Sub
        Try
            ' An edit that was not confirmed reloads the hardware's attributes before placement.
            If m_bOnEdit Then
                If Not m_bConfirmed Then
                    m_cHardware.ReloadHWAttibutes()
                End If
            End If
            ' With one configuration, the components are placed here only when the preview toggle
            ' is off. With several, they are always placed. Errors are reported but do not stop
            ' the cleanup below.
            If m_cHardware.Configurations.Count = 1 Then
                If Not TogglePreview.Checked Then
                    m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked)
                End If
            Else
                m_cHardware.PlaceHWComponents(0, True, ToggleDrill.Checked)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Releasing the hardware and clearing the page selection run even if placement failed, and
        ' their own errors are ignored.
        Try
            m_cHardware.TerminateClass()

            m_cHardware.Page.ClearSelectedItems()
        Catch ex As Exception
        End Try
        Try
            ' Focus returns to the window handle stored on the hardware object, and any failure
            ' there is ignored.
            Dim ICBackHwnd As Integer
            ICBackHwnd = m_cHardware.IC_HWND
            apiSetFocus(ICBackHwnd)

        Catch ex As Exception
        End Try


        ' Saved under the same keys that Load reads.
        SaveSetting("JalsarioEng-HWPlacement", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-HWPlacement", "Dialog", "Left", Me.Left)
        SaveSetting("JalsarioEng-HWPlacement", "Dialog", "AddToBOM", Val(ToggleAddToBOM.Checked))
    End Sub
    Private Sub ToggleParams_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleParams.CheckedChanged
        ' The two groups share one location, so exactly one of them is visible. PanelParam and the
        ' toggle are raised so they stay above whichever group shows.
        GroupOriginVertex.Visible = Not ToggleParams.Checked
        GroupParameters.Visible = ToggleParams.Checked

        PanelParam.BringToFront()
        ToggleParams.BringToFront()

    End Sub
    Private Sub ComboFace_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboFace.SelectedIndexChanged
        ' Ignored while Load is filling the controls.
        If m_bOnInit Then Exit Sub
        m_cHardware.SetActiveTransformOnFace(ComboFace.SelectedIndex)

        ' The selected tab index is used as the configuration index.
        Dim cConfig As HWConfiguration = m_cHardware.Configurations(TabConfigs.SelectedIndex)
        UpdateItemValues(cConfig)
        Exit Sub

    End Sub
    Private Sub ComboVertex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboVertex.SelectedIndexChanged
        If m_bOnInit Then Exit Sub
        Dim lngOldAxDirection As Integer, lngNewAxDirection As Integer
        Dim sTmpExpX, sTmpExpY As String, sXB4, sYB4 As String
        ' The axis is captured before the vertex changes, because the new vertex may come with a
        ' different AxDirection, which is read back below.
        lngOldAxDirection = m_cHardware.AxDirection
        m_cHardware.SelectedVertex = ComboVertex.SelectedIndex
        ' Commas become dots because Val only accepts a period as the decimal separator, so "12,5"
        ' would otherwise read as 12.
        m_cHardware.PosZ = Val(txtZ.Text.Replace(",", "."))

        If m_cHardware.AxDirection = 1 Then
            OptDirectionX.Checked = True
            m_dPanelLength = m_cHardware.LenX
        Else
            OptDirectionY.Checked = True
            m_dPanelLength = m_cHardware.LenY
        End If
        lngNewAxDirection = m_cHardware.AxDirection

        ' When the axis flips, X and Y trade places: the position text boxes are swapped and
        ' pushed into PosX and PosY, and each expression moves to the other axis. Both expressions
        ' are cleared first, so an empty one leaves its new axis cleared rather than keeping the
        ' old value.
        If lngOldAxDirection <> lngNewAxDirection Then

            Dim sTmp As String
            sTmp = txtY.Text
            txtY.Text = txtX.Text
            txtX.Text = sTmp

            m_cHardware.PosY = Val(txtY.Text.Replace(",", "."))
            m_cHardware.PosX = Val(txtX.Text.Replace(",", "."))

            sTmpExpX = m_cHardware.ConvertStringToExpression(TxtParamX.Text)
            sTmpExpY = m_cHardware.ConvertStringToExpression(txtParamY.Text)

            sXB4 = TxtParamX.Text
            sYB4 = txtParamY.Text
            m_cHardware.SetParamExpression_X("")
            m_cHardware.SetParamExpression_Y("")

            TxtParamX.Text = ""
            txtParamY.Text = ""


            If sTmpExpX <> "" Then m_cHardware.SetParamExpression_Y(sTmpExpX)

            If sTmpExpY <> "" Then m_cHardware.SetParamExpression_X(sTmpExpY)
            TxtParamX.Text = sYB4
            txtParamY.Text = sXB4
        End If

        tsLblMaxX.Text = "Max X: " & Math.Round(m_cHardware.LenX, 3)
        tsLblMaxY.Text = "Max Y: " & Math.Round(m_cHardware.LenY, 3)
        ResetApplyEnableState()
        ' Any active preview is switched off before the selected tab's configuration gets the new
        ' length and is recomputed.
        If TogglePreview.Checked Then TogglePreview.Checked = False
        Dim cConfig As HWConfiguration = m_cHardware.Configurations(TabConfigs.SelectedIndex)
        cConfig.Length = m_dPanelLength
        UpdateItemValues(cConfig)

    End Sub

    ''' <summary>
    ''' This runs for both radio buttons, so one switch can run the body twice. The body reads
    ''' OptDirectionX.Checked, not the sender, and only the run that changes AxDirection swaps the
    ''' X and Y expressions and their text boxes. A vertex change that flips the axis has already
    ''' set AxDirection, so its own swap is the only one.
    ''' </summary>
    Private Sub OptDirectionX_CheckedChanged(sender As Object, e As EventArgs) Handles OptDirectionX.CheckedChanged, OptDirectionY.CheckedChanged
        If m_bOnInit Then Exit Sub
        Dim lngOldAxDirection As Integer = m_cHardware.AxDirection

        If OptDirectionX.Checked Then
            m_cHardware.AxDirection = 1
            m_dPanelLength = m_cHardware.LenX
            ' The header colour of column 1 marks the axis, pink for X and pale green for Y, and
            ' is set only once the grid has columns.
            If GridConfig.ColumnCount > 0 Then
                GridConfig.Columns(1).HeaderCell.Style.BackColor = Color.Pink
            End If
        Else
            m_cHardware.AxDirection = 2

            m_dPanelLength = m_cHardware.LenY
            If GridConfig.ColumnCount > 0 Then
                GridConfig.Columns(1).HeaderCell.Style.BackColor = Color.PaleGreen
            End If

        End If
        ResetApplyEnableState()
        Dim sTmpExpX, sTmpExpY As String, sXB4 As String

        ' Unlike the vertex handler, only the expressions and their text boxes are swapped here,
        ' and txtX and txtY keep their values.
        If lngOldAxDirection <> m_cHardware.AxDirection Then
            sTmpExpX = m_cHardware.ConvertStringToExpression(TxtParamX.Text)
            sTmpExpY = m_cHardware.ConvertStringToExpression(txtParamY.Text)

            m_cHardware.SetParamExpression_X("")
            m_cHardware.SetParamExpression_Y("")

            If sTmpExpX <> "" Then m_cHardware.SetParamExpression_Y(sTmpExpX)

            If sTmpExpY <> "" Then m_cHardware.SetParamExpression_X(sTmpExpY)
            sXB4 = TxtParamX.Text
            TxtParamX.Text = txtParamY.Text
            txtParamY.Text = sXB4
        End If

        ' The selected tab's configuration takes the new axis length and is recomputed.
        Dim cConfig As HWConfiguration = m_cHardware.Configurations(TabConfigs.SelectedIndex)
        cConfig.Length = m_dPanelLength
        UpdateItemValues(cConfig)
    End Sub
#End Region

End Class
