Imports Infragistics.Win.UltraWinTree

Partial Public Class dlgHWReplacement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Hardware instance the dialog reloads and searches the library through; its Page is
    ''' the scene the trees are filled from.
    ''' </summary>
    Public WriteOnly Property Hardware() As Hardware
        Set(ByVal value As Hardware)
            m_cHardware = value
        End Set
    End Property

    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    Private Sub dlgHWReplacement_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        m_bOnInit = True

        ' Tree images by position: 0 library, 1 standard library, 2 folder, 3 hardware item,
        ' 4 removal, 5 item of type 1.
        ImageListTree.Images.Clear()
        ImageListTree.Images.Add(My.Resources.Library_ok)
        ImageListTree.Images.Add(My.Resources.Hardware_book)
        ImageListTree.Images.Add(My.Resources.folder_open)
        ImageListTree.Images.Add(My.Resources.HW_object)
        ImageListTree.Images.Add(My.Resources.cross)
        ImageListTree.Images.Add(My.Resources.HWL_object)

        ' The index of the type is the value written into the hardware (0 structural, 1 cosmetic).
        ComboHWType.Items.Clear()
        ComboHWType.Items.Add(My.Resources.SN_HWTYPE_STRUCTURAL)
        ComboHWType.Items.Add(My.Resources.SN_HWTYPE_COSMETIC)
        ' The cell editors are shown over a cell when it is edited.
        txtNewElement.Visible = False
        btnPreview.Visible = False
        ComboHWType.Visible = False
        btnPreviewType.Visible = False

        ' No shapes given: the whole page is scanned.
        If m_objSelectedTShapes Is Nothing Then ReDim m_objSelectedTShapes(-1)

        populateTreeLibrary()
        InitTreeView()

        m_bOnInit = False
    End Sub

End Class
