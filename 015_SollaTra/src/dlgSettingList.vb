' Shows saved hardware settings in a tree, displays the values of the selected setting and returns
' the chosen HWConfiguration to the caller through SelectedHWConf. The caller sets ICBaseApp,
' CreateNewRecord and, when adding, SelectedHWConf before showing the form, because Load reads
' them. Load restores the saved geometry, recentres the dialog inside the host frame, may store
' the passed configuration as a new numbered record, and then fills the tree. Selecting an entry
' loads it into m_cHWConf. OK or a double-click marks it accepted, and any other way of closing
' clears it.
Imports interop.ValvaVik

Public Class dlgSettingList

    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Set only by OK or a double-click on an entry. FormClosing reads it to decide whether
    ''' SelectedHWConf keeps its value.
    ''' </summary>
    Private m_bAccepted As Boolean
    ''' <summary>
    ''' Serves as input (the configuration to store when CreateNewRecord is set) and as output (the
    ''' setting picked in the tree). The selection and rename handlers overwrite it.
    ''' </summary>
    Private m_cHWConf As HWConfiguration
    ''' <summary>
    ''' Read only by populateTreeList during Load, so it has no effect unless it is set before the
    ''' form is shown.
    ''' </summary>
    Private m_AddRecord As Boolean
    ''' <summary>
    ''' Used by SetDialogPosition. If it is not set, the frame lookup throws, the exception is
    ''' swallowed and the restored position stays as it is.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp

    Public Sub New()
        MyBase.New()
        ' Set the language
        Call Utils.setActiveLanguage()
        ' Required by Windows Form Designer
        InitializeComponent()
    End Sub

    Public Property SelectedHWConf() As HWConfiguration
        Get
            Return m_cHWConf
        End Get
        Set(value As HWConfiguration)
            m_cHWConf = value
        End Set
    End Property
    Public WriteOnly Property CreateNewRecord() As Boolean
        Set(value As Boolean)
            m_AddRecord = value
        End Set
    End Property
    Public WriteOnly Property ICBaseApp() As IZBaseApp
        Set(value As IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    Private Sub dlgForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Ctrl+Enter acts as OK only while OK is enabled, which means a valid entry is
            ' selected. Plain Enter does nothing here. This works because KeyPreview is set in
            ' Load.
            If e.Control AndAlso btnOk.Enabled Then
                Call btnOk_Click(btnOk, New System.EventArgs)
            Else
            End If
        End If
    End Sub

    Private Sub SetDialogPosition()
        ' Set position to be inside IC application
        Try
            Dim frame As IZFrame
            Dim xLeft, xTop, xRight, xBottom As Integer
            Dim xNewLeft As Integer
            Dim xNewTop As Integer
            ' initialize instances
            frame = m_cIZBaseApp.Frame
            ' Get window dimensions
            Call frame.GetWindowRect(xLeft, xTop, xRight, xBottom)
            ' get the current edit form position 
            xNewLeft = Me.Left
            xNewTop = Me.Top
            ' control if the edit form is inside the IC Application window
            If (xNewLeft < xLeft) Or (xNewLeft > xRight) Then
                ' For a frame from 100 to 900 with a width of 300, this gives 500 - 150 = 350. The
                ' division yields a Double, which is converted back to Integer on assignment.
                xNewLeft = CInt(xLeft + xRight) / 2 - Me.Width / 2
            End If
            If (xNewTop > xBottom) Or (xNewTop < xTop) Then
                xNewTop = CInt(xTop + xBottom) / 2 - Me.Height / 2
            End If
            ' set the position of the edit form
            Me.Left = xNewLeft
            Me.Top = xNewTop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dlgSettingList_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Adjust current DPI setting for high resolution screen 
        HighDpiHelper.AdjustControlImagesDpiScale(Me)

        ' Val turns unreadable stored text into 0. When no value is stored, the current value is
        ' the default. Geometry is restored before SetDialogPosition so the recentring checks the
        ' saved position.
        Me.Top = CInt(Val(GetSetting("JalsarioEng-HWSettingList", "Dialog", "Top", CStr(Me.Top))))
        Me.Left = CInt(Val(GetSetting("JalsarioEng-HWSettingList", "Dialog", "Left", CStr(Me.Left))))
        Me.Width = CInt(Val(GetSetting("JalsarioEng-HWSettingList", "Dialog", "Width", CStr(Me.Width))))
        Me.Height = CInt(Val(GetSetting("JalsarioEng-HWSettingList", "Dialog", "Height", CStr(Me.Height))))
        ' set the position of the dialog inside the IRONCAD Window
        SetDialogPosition()

        Me.KeyPreview = True

        'populate Tree List
        Me.ImageListTree.Images.Add("0,", My.Resources.Hardware_book)
        Me.ImageListTree.Images.Add("1,", My.Resources.HWL_object)

        populateTreeList()
    End Sub

    Private Sub dlgSettingList_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Covers Escape, the title-bar close and Cancel, so the caller sees Nothing unless a
        ' setting was accepted.
        If Not m_bAccepted Then
            m_cHWConf = Nothing
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        m_cHWConf = Nothing
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        m_bAccepted = True
        ' Geometry is saved only on OK, so closing any other way keeps the previously stored size
        ' and position.
        SaveSetting("JalsarioEng-HWSettingList", "Dialog", "Top", CStr(Me.Top))
        SaveSetting("JalsarioEng-HWSettingList", "Dialog", "Left", CStr(Me.Left))
        SaveSetting("JalsarioEng-HWSettingList", "Dialog", "Width", CStr(Me.Width))
        SaveSetting("JalsarioEng-HWSettingList", "Dialog", "Height", CStr(Me.Height))
        Me.Close()
    End Sub

    Private Sub btnDeleteEntry_Click(sender As Object, e As EventArgs) Handles btnDeleteEntry.Click
        If Not TreeLibrary.SelectedNodes Is Nothing Then
            If TreeLibrary.SelectedNodes.Count > 0 Then
                Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeLibrary.SelectedNodes(0)
                If Not node Is Nothing Then
                    ' Entry keys have the form "ID_<number>". Substring(3) strips the prefix and
                    ' Val parses the rest, so "ID_12" gives 12. The node is removed only when the
                    ' data layer reports success.
                    If node.Key.StartsWith("ID_") Then
                        If DataUtils.RemoveSingleHWSetting(Val(node.Key.Substring(3))) Then
                            node.Remove()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TreeLibrary_BeforeLabelEdit(sender As Object, e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TreeLibrary.BeforeLabelEdit
        ' Only nodes whose key starts with "ID" can be renamed, so the root "LIB" cannot be
        ' edited.
        If Not e.TreeNode.Key.StartsWith("ID") Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TreeLibrary_AfterLabelEdit(sender As Object, e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles TreeLibrary.AfterLabelEdit
        ' Reloads the stored configuration so the update rewrites the record under its new name
        ' with its existing values. This also replaces whatever m_cHWConf held.
        m_cHWConf = DataUtils.getSingleHWSetting(Val(e.TreeNode.Key.Substring(3)))
        DataUtils.UpdateHWSettingList(e.TreeNode.Text, Val(e.TreeNode.Key.Substring(3)), m_cHWConf)
    End Sub

    Private Sub TreeLibrary_AfterSelect(sender As Object, e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeLibrary.AfterSelect
        ' Both buttons are disabled first, so they stay disabled when the root is selected,
        ' nothing is selected or the setting fails to load.
        btnOk.Enabled = False
        btnDeleteEntry.Enabled = False
        If e.NewSelections.Count > 0 Then
            If e.NewSelections(0).Key.StartsWith("ID_") Then
                m_cHWConf = Nothing
                m_cHWConf = DataUtils.getSingleHWSetting(Val(e.NewSelections(0).Key.Substring(3)))
                If Not m_cHWConf Is Nothing Then
                    btnOk.Enabled = True
                    btnDeleteEntry.Enabled = True
                    ' Mode 0 shows the start distance and step, mode 1 only the step, and mode 2
                    ' the start and end distances without the optimise toggle. Any other value
                    ' leaves the mode text and visibility from the previous selection.
                    Select Case m_cHWConf.Mode
                        Case 0
                            txtMode.Text = My.Resources.SN_MODE1
                            txtD0.Visible = True
                            txtStep.Visible = True
                            txtD1.Visible = False
                            ToggleOptimize.Visible = True
                        Case 1
                            txtMode.Text = My.Resources.SN_MODE2
                            txtD0.Visible = False
                            txtStep.Visible = True
                            txtD1.Visible = False
                            ToggleOptimize.Visible = True
                        Case 2
                            txtMode.Text = My.Resources.SN_MODE3
                            txtD0.Visible = True
                            txtStep.Visible = False
                            txtD1.Visible = True
                            ToggleOptimize.Visible = False
                    End Select
                    txtStep.Text = m_cHWConf.StepDist
                    txtD0.Text = m_cHWConf.StartDistance
                    txtD1.Text = m_cHWConf.EndDistance
                    txtN.Text = m_cHWConf.Elements
                    ToggleOptimize.Checked = m_cHWConf.Optimized
                End If
            End If
        End If
    End Sub

    Private Sub TreeLibrary_DoubleClick(sender As Object, e As EventArgs) Handles TreeLibrary.DoubleClick
        If Not TreeLibrary.SelectedNodes Is Nothing Then
            If TreeLibrary.SelectedNodes.Count > 0 Then
                Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeLibrary.SelectedNodes(0)
                If Not node Is Nothing Then
                    ' Loads and accepts the entry in one step, like selecting and pressing OK, but
                    ' without saving the dialog geometry.
                    If node.Key.StartsWith("ID_") Then
                        m_cHWConf = Nothing
                        m_cHWConf = DataUtils.getSingleHWSetting(Val(node.Key.Substring(3)))
                        If Not m_cHWConf Is Nothing Then
                            m_bAccepted = True
                            Me.Close()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub populateTreeList()
        Dim tRoot As Infragistics.Win.UltraWinTree.UltraTreeNode
        tRoot = TreeLibrary.Nodes.Add("LIB", My.Resources.SN_USERLIST)
        tRoot.LeftImages.Add(ImageListTree.Images(0))
        tRoot.Expanded = True
        'Populate items here
        Dim num As Integer = 0
        Dim newName As String
        num = DataUtils.GetHWSettingNumber()
        ' A negative count is treated as zero. The name then uses count + 1, so four stored
        ' settings give the default name followed by 5.
        If num < 0 Then
            num = 0
        End If
        num = num + 1
        ' get the next available number
        newName = My.Resources.SN_SETTINGNAME & " " & num

        ' The record is stored before the tree is filled, so the new entry already appears in the
        ' list.
        If m_AddRecord Then
            'if true a new record is inserted with the current
            'configuration settings
            DataUtils.SaveHWSettingList(newName, m_cHWConf)
        End If
        DataUtils.populateTreeSettingList(tRoot)

    End Sub

End Class
