Imports Infragistics.Win.UltraWinTree
Imports interop.ValvaVik

''' <summary>
''' Material manager: lists the panels of the BOM with their material, and gives the selected
''' panels another material and type from the material files.
''' </summary>
Public Class dlgMaterialMgr

    Private m_cMainNode As UltraTreeNode
    Private m_objPage As Object
    Private m_cIZBaseApp As IZBaseApp

    Public WriteOnly Property MainNode() As UltraTreeNode
        Set(ByVal Value As UltraTreeNode)
            m_cMainNode = Value
        End Set
    End Property

    Public WriteOnly Property ICPage() As Object
        Set(ByVal Value As Object)
            m_objPage = Value
        End Set
    End Property

    Public WriteOnly Property ICBaseApp() As IZBaseApp
        Set(ByVal Value As IZBaseApp)
            m_cIZBaseApp = Value
        End Set
    End Property

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub dlgMaterialMgr_Load(sender As Object, e As EventArgs) Handles Me.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)

        GridPanels.Columns.Add("Name", My.Resources.SN_BOM_NAME)
        GridPanels.Columns.Add("Material", My.Resources.SN_BOM_MAT)
        GridPanels.Columns.Add("Type", My.Resources.SN_BOM_MATTYPE)
        GridPanels.Columns.Add("S", My.Resources.SN_TITLE_S)
        GridPanels.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        populateGridPanels()

        DataUtils.populateComboMaterialCategories(cboCategory, 0)
        If cboCategory.Items.Count > 0 Then cboCategory.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' One row per checked panel of the BOM tree; the row keeps the panel's tree shape.
    ''' </summary>
    Private Sub populateGridPanels()
        GridPanels.Rows.Clear()
        If m_cMainNode Is Nothing Then Exit Sub
        addPanelRows(m_cMainNode)
    End Sub

    Private Sub addPanelRows(ByVal cNode As UltraTreeNode)
        If cNode.CheckedState = CheckState.Unchecked Then Exit Sub
        If Not cNode.DataKey Is Nothing AndAlso Utils.IsShapeAPanel(cNode.DataKey.instanceshape) Then
            Try
                Dim objTShape As Object = cNode.DataKey
                Dim cIZelm As IZElement = Utils.XFormTShapeToIZElement(objTShape)
                Dim cPanel As New GARDENIAPannello.Pannello(cIZelm, objTShape.instanceshape)
                Dim iRow As Integer = GridPanels.Rows.Add(cNode.Text, cPanel.Materiale, cPanel.MaterialType, cPanel.S)
                GridPanels.Rows(iRow).Tag = objTShape
            Catch ex As Exception
            End Try
        End If
        For i As Integer = 0 To cNode.Nodes.Count - 1
            addPanelRows(cNode.Nodes(i))
        Next
    End Sub

    ''' <summary>
    ''' The first entry of the category list is the standard one: the material files lying directly
    ''' in the Materials folder.
    ''' </summary>
    Private Function GetSelectedCategory() As String
        If cboCategory.SelectedIndex <= 0 Then Return ""
        Return cboCategory.Text
    End Function

    Private Sub cboCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCategory.SelectedIndexChanged
        DataUtils.populateComboMaterials(GetSelectedCategory(), cboMaterial)
        cboType.Items.Clear()
    End Sub

    Private Sub cboMaterial_TextChanged(sender As Object, e As EventArgs) Handles cboMaterial.TextChanged
        DataUtils.populateComboTypes(GetSelectedCategory(), cboMaterial.Text, cboType)
    End Sub

    ''' <summary>
    ''' Gives the selected panels the chosen material and type, reads the material's data and
    ''' texture from its file, and stores them in the panels.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        If cboMaterial.Text = "" Then Exit Sub

        Dim strCategory As String = GetSelectedCategory()

        Cursor.Current = Cursors.WaitCursor
        For Each cRow As DataGridViewRow In GridPanels.SelectedRows
            Dim objTShape As Object = cRow.Tag
            If objTShape Is Nothing Then Continue For
            Try
                Dim cIZelm As IZElement = Utils.XFormTShapeToIZElement(objTShape)
                Dim cPanel As New GARDENIAPannello.Pannello(cIZelm, objTShape.instanceshape)
                cPanel.MaterialCategory = strCategory
                cPanel.Materiale = cboMaterial.Text
                cPanel.MaterialType = cboType.Text
                DataUtils.populatePanelInformations(strCategory, cboMaterial.Text, cboType.Text, cPanel)
                cPanel.ApplyTexture = True
                cPanel.TerminateClass(True)

                cRow.Cells(1).Value = cPanel.Materiale
                cRow.Cells(2).Value = cPanel.MaterialType
            Catch ex As Exception
            End Try
        Next
        If Not m_objPage Is Nothing Then m_objPage.update()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
