' Shows the user's saved hardware configuration files in a tree and shows the settings of the
' configuration the user picks. Selecting a node whose key begins with "ID_" loads a list of
' configurations from the file path after that prefix. It adds one tab per configuration beyond
' the first and fills the fields from configuration 0. OK, Ctrl+Enter or a double-click accepts,
' and the list is then read through SelectedHWConf. Any other close clears the list to Nothing.
' The dialog's position and size are restored from user settings on load and saved only by OK.
Imports CX_ICAOCommon.Wrappers


Public Class dlgHWUserList

    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Set by OK and by double-click before closing, so that FormClosing keeps the loaded list
    ''' instead of discarding it.
    ''' </summary>
    Private m_bAccepted As Boolean
    ''' <summary>
    ''' Replaced on every selection of an "ID_" node; item i belongs to tab page i.
    ''' </summary>
    Private m_cHWConfList As ArrayList
    ''' <summary>
    ''' Used only by SetDialogPosition to read the host frame's window rectangle.
    ''' </summary>
    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

    Public Sub New()

        ' Runs before InitializeComponent, so whatever it sets is already in effect when the
        ' controls are built.
        Utils.setActiveLanguage()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns Nothing after a cancel or an unaccepted close. After acceptance it returns the list
    ''' loaded for the last selected "ID_" node.
    ''' </summary>
    Public ReadOnly Property SelectedHWConf() As ArrayList
        Get
            Return m_cHWConfList
        End Get
    End Property

    ''' <summary>
    ''' Must be set before the form loads. If it is Nothing, SetDialogPosition fails inside its Try
    ''' and the restored position is kept unchanged.
    ''' </summary>
    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>
    ''' Works because Load sets KeyPreview. Escape closes without acceptance, so FormClosing
    ''' discards the list. Enter acts only together with Ctrl, and only while OK is enabled.
    ''' </summary>
    Private Sub dlgForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            If e.Control And btnOk.Enabled Then
                btnOk_Click(btnOk, New System.EventArgs)
            End If
            Exit Sub
        End If
    End Sub

    Private Sub SetDialogPosition()
        Try
            Dim cFrame As interop.ValvaVik.IZFrame
            Dim l As Integer
            Dim t As Integer
            Dim r As Integer
            Dim b As Integer
            Dim x As Integer
            Dim y As Integer

            cFrame = m_cIZBaseApp.Frame
            ' The coordinates arrive in the order left, b, right, t. The checks below treat b as
            ' the smallest and t as the largest allowed top.
            cFrame.GetWindowRect(l, b, r, t)

            x = Me.Left
            y = Me.Top

            ' Only the top-left corner is tested. Example: frame left 0, right 1000, dialog Left
            ' 1200 and Width 400 gives x = 500 - 200 = 300, centring it horizontally.
            If x < l Or x > r Then
                ' The division is floating point and the result is rounded when stored in the
                ' Integer, e.g. 500.5 - 200 = 300.5 becomes 300.
                x = (l + r) / 2 - Me.Width / 2
            End If
            If y > t Or y < b Then
                y = (t + b) / 2 - Me.Height / 2
            End If

            Me.Left = x
            Me.Top = y
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dlgHWUserList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        Me.KeyPreview = True
        ' On first use the current value is the default, so nothing moves. A stored position is
        ' then rechecked by SetDialogPosition, so one lying outside the host frame is recentred.
        Me.Top = Val(GetSetting("JalsarioEng-HWUserList", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioEng-HWUserList", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("JalsarioEng-HWUserList", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("JalsarioEng-HWUserList", "Dialog", "Height", Me.Height))
        SetDialogPosition()

        ' populateTreeList takes Images(1) for the root, so this order of additions decides which
        ' picture it gets.
        ImageListTree.Images.Add("0,", My.Resources.Library_ok)
        ImageListTree.Images.Add("1,", My.Resources.Hardware_book)
        ImageListTree.Images.Add("2,", My.Resources.HWL_object)

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'ora si popola la struttura ad albero
        Call populateTreeList()

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Covers every close path, including Escape and the title bar. Clear also empties the list for
    ''' anyone still holding a reference to it.
    ''' </summary>
    Private Sub dlgHWUserList_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not m_bAccepted Then
            If Not m_cHWConfList Is Nothing Then m_cHWConfList.Clear()
            m_cHWConfList = Nothing
        End If
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs)
        Dim oLic As JalsarioMain.JalsarioLic

        oLic = New JalsarioMain.JalsarioLic
        ' The version text is Major.Minor.Revision, e.g. "2.1.5"; the Build number is left out.
        oLic.showInformations(Utils.GetAppFolder() + "\" + "JalsarioEng.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        oLic = Nothing
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Close then raises FormClosing, which finds the field already Nothing.
        If Not m_cHWConfList Is Nothing Then m_cHWConfList.Clear()
        m_cHWConfList = Nothing
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Set before Close so FormClosing keeps the list. The position settings are written here
        ' only.
        m_bAccepted = True
        SaveSetting("JalsarioEng-HWUserList", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-HWUserList", "Dialog", "Left", Me.Left)
        SaveSetting("JalsarioEng-HWUserList", "Dialog", "Width", Me.Width)
        SaveSetting("JalsarioEng-HWUserList", "Dialog", "Height", Me.Height)


        Me.Close()
    End Sub

    Private Sub btnDeleteEntry_Click(sender As Object, e As EventArgs) Handles btnDeleteEntry.Click
        Dim treeNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim bOk As DialogResult

        If TreeLibrary.SelectedNodes Is Nothing Then Exit Sub
        If TreeLibrary.SelectedNodes.Count <= 0 Then Exit Sub

        treeNode = TreeLibrary.SelectedNodes(0)

        If treeNode Is Nothing Then Exit Sub

        ' Only "ID_" nodes stand for files, so the root and other nodes cannot be deleted. Both No
        ' and Cancel leave everything unchanged.
        If treeNode.Key.StartsWith("ID_") Then
            bOk = MessageBox.Show(My.Resources.SN_CONFIRMDELETECONFIG, "Jalsario", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If bOk = DialogResult.Yes Then
                Try
                    ' The file is deleted first. If that throws, the exception is swallowed and
                    ' the node and buttons stay as they were.
                    System.IO.File.Delete(treeNode.Key.Substring(3))
                    btnOk.Enabled = False
                    btnDeleteEntry.Enabled = False
                    treeNode.Remove()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub TreeLibrary_AfterSelect(sender As Object, e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeLibrary.AfterSelect
        Dim CollectionTabPages As TabControl.TabPageCollection
        Dim i As Integer

        ' The buttons are disabled first, so every early exit below leaves OK and Delete off.
        btnOk.Enabled = False
        btnDeleteEntry.Enabled = False
        If e.NewSelections.Count <= 0 Then Exit Sub

        If e.NewSelections(0).Key.StartsWith("ID_") Then
            CollectionTabPages = TabConfigs.TabPages
            ' The loop counts down so the remaining indices stay valid. Page 0 is kept and reused
            ' for configuration 0.
            For i = CollectionTabPages.Count - 1 To 1 Step -1
                TabConfigs.TabPages.RemoveAt(i)
            Next

            ' The path is the node key without its three-character "ID_" prefix. A Nothing or
            ' empty result still replaces the previous list.
            m_cHWConfList = DataUtils.GetUserList(e.NewSelections(0).Key.Substring(3))
            If m_cHWConfList Is Nothing Then Exit Sub
            If m_cHWConfList.Count <= 0 Then
                Exit Sub
            End If

            btnOk.Enabled = True
            btnDeleteEntry.Enabled = True
            'in base al numero delle configurazioni si aggiungono le tabpage

            For i = 1 To m_cHWConfList.Count - 1
                ' The addition happens before concatenation. With three configurations this adds
                ' "Conf:2" and "Conf:3" after the first page.
                TabConfigs.TabPages.Add("Conf:" & i + 1)
            Next

            Call UpdateDialogByConfig(0)
        End If
    End Sub

    Private Sub TreeLibrary_DoubleClick(sender As Object, e As EventArgs) Handles TreeLibrary.DoubleClick
        Dim treeNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        If TreeLibrary.SelectedNodes Is Nothing Then Exit Sub
        If TreeLibrary.SelectedNodes.Count <= 0 Then Exit Sub

        treeNode = TreeLibrary.SelectedNodes(0)

        If treeNode Is Nothing Then Exit Sub

        If treeNode.Key.StartsWith("ID_") Then
            ' As in AfterSelect, Nothing and an empty list are rejected; the dialog position is not
            ' saved.
            m_cHWConfList = DataUtils.GetUserList(treeNode.Key.Substring(3))
            If Not m_cHWConfList Is Nothing AndAlso m_cHWConfList.Count > 0 Then
                m_bAccepted = True
                Me.Close()
            End If
        End If
    End Sub

    Private Sub TabConfigs_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabConfigs.Selecting
        ' The tab index is used directly as the list index, before the new page is shown.
        Call UpdateDialogByConfig(e.TabPageIndex)
    End Sub

    Private Sub UpdateDialogByConfig(iIndex As Integer)
        Dim cHWConfig As HWConfiguration

        cHWConfig = m_cHWConfList.Item(iIndex)

        ' Only modes 0, 1 and 2 change the mode text and which fields are visible. Any other value
        ' keeps the previous configuration's text and layout, but the values below are still
        ' overwritten.
        Select Case cHWConfig.Mode
            Case 0
                txtMode.Text = My.Resources.SN_MODE1

                txtD0.Visible = True
                txtStep.Visible = True
                txtD1.Visible = False
                ToggleOptimize.Visible = True
                lblOptimize.Visible = True

            Case 1
                txtMode.Text = My.Resources.SN_MODE2

                txtD0.Visible = False
                txtStep.Visible = True
                txtD1.Visible = False
                ToggleOptimize.Visible = True
                lblOptimize.Visible = True

            Case 2
                txtMode.Text = My.Resources.SN_MODE3

                txtD0.Visible = True
                txtStep.Visible = False
                txtD1.Visible = True
                ToggleOptimize.Visible = False
                lblOptimize.Visible = False

        End Select

        txtStep.Text = cHWConfig.StepDist
        txtD0.Text = cHWConfig.StartDistance
        txtD1.Text = cHWConfig.EndDistance
        txtN.Text = cHWConfig.Elements
        ToggleOptimize.Checked = cHWConfig.Optimized
        txtLibrary.Text = cHWConfig.HWDir
        ' Tag keeps a second copy of the directory alongside the displayed text.
        txtLibrary.Tag = cHWConfig.HWDir
        txtElement.Text = cHWConfig.HWName
        txtConfZ.Text = cHWConfig.ZPosition
    End Sub

    Private Sub populateTreeList()
        Dim rootNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        'Aggiunge i gruppi 
        'aggiunge inoltre i dati di ogni configurazione
        rootNode = TreeLibrary.Nodes.Add("LIB", My.Resources.SN_USERLIST)
        rootNode.LeftImages.Add(ImageListTree.Images(1))
        rootNode.Expanded = True

        DataUtils.populateTreeUserList(rootNode)

    End Sub
End Class
