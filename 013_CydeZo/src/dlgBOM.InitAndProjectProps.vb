' Hosts the bill-of-materials dialog inside a CAD host application: the ICPage setter attaches the
' host page and its active document, and the Load handler restores the saved geometry, keeps the
' dialog over the host frame and then calls InitDialog. InitDialog fills the image list, hides
' tools when running on ICCompose, builds the tree and grid, and loads the project properties tab.
' On close, focus returns to the host window and the position and splitter width are saved under
' the same settings keys Load reads. Each project text box writes its text to a custom document
' property on every text change.
#Region " Imports statements "
Imports System.Windows.Forms
Imports GARDENIAPannello
Imports System.Drawing.Drawing2D
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports interop.ValvaVik
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinEditors
Imports BelneLio
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Documents.Report.Document
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports Infragistics.Documents.Excel
#End Region

Partial Public Class dlgBOM : Inherits System.Windows.Forms.Form

    Friend WithEvents UnlockByOKECODEIDToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Runs setActiveLanguage before InitializeComponent, so any culture it sets is already in
    ''' effect when the designer code reads localized resources.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        setActiveLanguage()

        InitializeComponent()

    End Sub

#Region " Public methods "

    ''' <summary>
    ''' Must be assigned before the form loads, because InitDialog, SetDialogPosition and the
    ''' property handlers all use the page, application and document kept here.
    ''' </summary>
    Public WriteOnly Property ICPage() As Object
        Set(ByVal Value As Object)

            m_objPage = Value

            ' Errors from either accessor are ignored. If both return Nothing, the property exits
            ' and m_cIZApp and m_cIZSceneDoc keep their earlier values.
            On Error Resume Next
            Dim cIZPageEx = m_objPage.Application.ZIronCADApp()

            If cIZPageEx Is Nothing Then cIZPageEx = m_objPage.Application.ZInovateApp()

            If (cIZPageEx Is Nothing) Then Exit Property

            m_cIZApp = cIZPageEx
            m_cIZSceneDoc = m_cIZApp.ActiveDoc

        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Position the dialog in a visible screen point
    ''' </summary>
    Private Sub SetDialogPosition()

        Try

            'Set the form in visible space
            Dim cIZFrame As IZFrame = m_cIZApp.Frame
            Dim frameLeft As Integer
            Dim frameTop As Integer
            Dim frameRight As Integer
            Dim frameBottom As Integer
            ' Only the dialog's top-left corner is tested against the frame rectangle, not its
            ' full size.
            cIZFrame.GetWindowRect(frameLeft, frameBottom, frameRight, frameTop)

            Dim l As Integer = Me.Left
            Dim t As Integer = Me.Top

            'change offset if I am passing another monitor
            If l < frameLeft Or l > frameRight Then l = CInt((frameLeft + frameRight) / 2 - Me.Width / 2)
            If t > frameTop Or t < frameBottom Then t = CInt((frameTop + frameBottom) / 2 - Me.Height / 2)

            'set
            Me.Left = l
            ' Any failure, including an unset m_cIZApp, is swallowed, so the dialog keeps its
            ' restored position.
            Me.Top = t
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' On load event
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event arguments</param>
    Private Sub dlgBOM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The images are scaled before LeftImagesSize is copied from the image list, so tree icons
        ' are sized to the current DPI.
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        HighDpiHelper.AdjustImageListToDpiScale(Me, Me.ImageListTree)

        ' Set the left images size
        Me.TreeList.LeftImagesSize = New Size(Me.ImageListTree.ImageSize.Width, Me.ImageListTree.ImageSize.Height)

        ' Position dialog
        Me.Top = Val(GetSetting("JalsarioEng-BOM", "Dialog", "Top", CStr(Me.Top)))
        ' The current value is passed as the default, so the first run keeps the designer
        ' position. Val reads the stored string as a number.
        Me.Left = Val(GetSetting("JalsarioEng-BOM", "Dialog", "Left", CStr(Me.Left)))

        Me.SplitContainerTree.SplitterDistance = Val(GetSetting("JalsarioEng-BOM", "Dialog", "SplitterDistanceV", CStr(Me.SplitContainerTree.SplitterDistance)))
        ' Runs after the restore, so a position saved on another monitor is moved back over the
        ' host frame.
        SetDialogPosition()

        InitDialog()
    End Sub

    ''' <summary>
    ''' Dialog initialization
    ''' </summary>
    Public Sub InitDialog()

        Me.TabProperties.Tabs(0).Text = My.Resources.SN_DATA
        Me.TabProperties.Tabs(1).Text = My.Resources.SN_PROPERTIES
        ImageListTree.Images.Add("0", My.Resources.iclogored)
        ImageListTree.Images.Add("1", My.Resources.assembly_cabinet)
        ImageListTree.Images.Add("2", My.Resources.tree_assem)
        ImageListTree.Images.Add("3", My.Resources.tree_fianco)
        ImageListTree.Images.Add("4", My.Resources.tree_schiena)
        ImageListTree.Images.Add("5", My.Resources.tree_base)
        ImageListTree.Images.Add("6", My.Resources.tree_top_inc)
        ImageListTree.Images.Add("7", My.Resources.tree_generic)
        ImageListTree.Images.Add("8", My.Resources.panelferramenta)
        ImageListTree.Images.Add("9", My.Resources.tree_Moulding)
        ImageListTree.Images.Add("10", My.Resources.tree_PROActive)

        ' Hide unused buttons
        If IsRunningOnICCompose(m_objPage.application()) Then

            tsbtnCreateBOMMaterial.Visible = False
            tsDropDownUpdateBOMMaterial.Visible = False
            tsbtnMarkElement.Visible = False

            tsbtnStartQPlan.Visible = False
            tsbtnStartQNest.Visible = False

            tsCheckElements.Visible = False
            tsLockUnlock.Visible = False

        End If

        ' This flag is set for the tree and grid setup only and is already False when
        ' populateTabPrjProps runs.
        m_bOnInit = True
        m_iPrecision = m_objPage.application.dialogprecision

        SplitContainerMain.Panel2Collapsed = True

        initTreeView()

        initGridCustom()
        ' The properties tab is selected before the data tab is hidden, so the hidden tab is never
        ' the selected one.
        TabProperties.Tabs(1).Selected = True
        TabProperties.Tabs(0).Visible = False
        m_bOnInit = False
        ' The default 1 makes the option checked when no setting is stored. A stored "True" or
        ' nonzero number also converts to checked.
        ExportPicturesToolStripMenuItem.Checked = GetSetting("JalsarioEng-BOM", "Dialog", "ExportPictures", 1)

        ' If populateTabPrjProps assigns these text boxes, each assignment raises TextChanged, and
        ' the handlers below write that value back to the document.
        populateTabPrjProps()

    End Sub

    ''' <summary>
    ''' On form closed event handler
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event arguments</param>
    Private Sub dlgBOM_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Settings are saved only when a host page was attached. The matching values are read back
        ' in dlgBOM_Load.
        If Not m_objPage Is Nothing Then

            ' Errors while returning focus to the host window and resetting its interactor are
            ' swallowed, so the position is still saved.
            Try
                Dim nHWND As Integer = m_objPage.application.HWND
                apiSetFocus(nHWND)
                ResetInteractor(m_objPage)
            Catch ex As System.Exception
            End Try

            'Register position
            SaveSetting("JalsarioEng-BOM", "Dialog", "Top", Me.Top)
            SaveSetting("JalsarioEng-BOM", "Dialog", "Left", Me.Left)
            SaveSetting("JalsarioEng-BOM", "Dialog", "SplitterDistanceV", Me.SplitContainerTree.SplitterDistance)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Despite its name, this handler runs on TextChanged, so every keystroke rewrites the
    ''' property. It reads m_cIZSceneDoc, so ICPage must have found a document first.
    ''' </summary>
    Private Sub txtTitle_Validated(sender As Object, e As EventArgs) Handles txtTitle.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        ' An empty box is stored as a single space, never as an empty string. The other project
        ' fields below follow the same rule with their own GARDENIA key.
        If txtTitle.Text = "" Then
            cPropertiesMgr.Item("GARDENIATitle") = " "
        Else
            cPropertiesMgr.Item("GARDENIATitle") = txtTitle.Text
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the title handler for the project field on each text change.
    ''' </summary>
    Private Sub txtProject_Validated(sender As Object, e As EventArgs) Handles txtProject.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtProject.Text = "" Then
            cPropertiesMgr.Item("GARDENIAProject") = " "
        Else
            cPropertiesMgr.Item("GARDENIAProject") = txtProject.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the revision box under its own key on each text change.
    ''' </summary>
    Private Sub txtRevision_Validated(sender As Object, e As EventArgs) Handles txtRevision.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtRevision.Text = "" Then
            cPropertiesMgr.Item("GARDENIARevision") = " "
        Else
            cPropertiesMgr.Item("GARDENIARevision") = txtRevision.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the version box under its own key on each text change.
    ''' </summary>
    Private Sub txtVersion_Validated(sender As Object, e As EventArgs) Handles txtVersion.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtVersion.Text = "" Then
            cPropertiesMgr.Item("GARDENIAVersion") = " "
        Else
            cPropertiesMgr.Item("GARDENIAVersion") = txtVersion.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the author box under its own key on each text change.
    ''' </summary>
    Private Sub txtAuthor_Validated(sender As Object, e As EventArgs) Handles txtAuthor.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtAuthor.Text = "" Then
            cPropertiesMgr.Item("GARDENIAAuthor") = " "
        Else
            cPropertiesMgr.Item("GARDENIAAuthor") = txtAuthor.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the state box under its own key on each text change.
    ''' </summary>
    Private Sub txtState_Validated(sender As Object, e As EventArgs) Handles txtState.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtState.Text = "" Then
            cPropertiesMgr.Item("GARDENIAState") = " "
        Else
            cPropertiesMgr.Item("GARDENIAState") = txtState.Text
        End If
    End Sub

    ''' <summary>
    ''' The date is stored as the raw text typed, with no parsing or format check.
    ''' </summary>
    Private Sub txtDate_Validated(sender As Object, e As EventArgs) Handles txtDate.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtDate.Text = "" Then
            cPropertiesMgr.Item("GARDENIADate") = " "
        Else
            cPropertiesMgr.Item("GARDENIADate") = txtDate.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the production code box under its own key on each text change.
    ''' </summary>
    Private Sub txtCodeProduction_Validated(sender As Object, e As EventArgs) Handles txtCodeProduction.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtCodeProduction.Text = "" Then
            cPropertiesMgr.Item("GARDENIACodeProduction") = " "
        Else
            cPropertiesMgr.Item("GARDENIACodeProduction") = txtCodeProduction.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the client code box under its own key on each text change.
    ''' </summary>
    Private Sub txtCodeClient_Validated(sender As Object, e As EventArgs) Handles txtCodeClient.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtCodeClient.Text = "" Then
            cPropertiesMgr.Item("GARDENIACodeClient") = " "
        Else
            cPropertiesMgr.Item("GARDENIACodeClient") = txtCodeClient.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the client box under its own key on each text change.
    ''' </summary>
    Private Sub txtClient_Validated(sender As Object, e As EventArgs) Handles txtClient.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtClient.Text = "" Then
            cPropertiesMgr.Item("GARDENIAClient") = " "
        Else
            cPropertiesMgr.Item("GARDENIAClient") = txtClient.Text
        End If
    End Sub

    ''' <summary>
    ''' The key here is GARDENIADescription, not one named after the text box.
    ''' </summary>
    Private Sub txtPrjDescription_Validated(sender As Object, e As EventArgs) Handles txtPrjDescription.TextChanged
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        If txtPrjDescription.Text = "" Then
            cPropertiesMgr.Item("GARDENIADescription") = " "
        Else
            cPropertiesMgr.Item("GARDENIADescription") = txtPrjDescription.Text
        End If
    End Sub
End Class
