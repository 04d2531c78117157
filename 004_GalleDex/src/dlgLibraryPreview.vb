''' <summary>
''' Shows the preview of one library element: SelectedLibrary (0 doors, 1 drawer bodies,
''' 2 drawer frontals, 3 panels), SelectedFolder below its models folder ("Oak\Classic") and
''' SelectedElement (the model's name without ".ics") must be set before the form loads.
''' </summary>
Public Class dlgLibraryPreview

    Private m_iSelectedLibrary As Integer
    Private m_strSelectedFolder As String = ""
    Private m_strSelectedElement As String = ""

    Public Sub New()

        Utils.setActiveLanguage()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public WriteOnly Property SelectedLibrary As Integer
        Set(value As Integer)
            m_iSelectedLibrary = value
        End Set
    End Property

    Public WriteOnly Property SelectedFolder As String
        Set(value As String)
            m_strSelectedFolder = If(value, "")
        End Set
    End Property

    Public WriteOnly Property SelectedElement As String
        Set(value As String)
            m_strSelectedElement = If(value, "")
        End Set
    End Property

    Private Sub dlgLibraryPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = GetLibraryName(m_iSelectedLibrary) & " - " & m_strSelectedElement
        lblName.Text = m_strSelectedElement

        ' Guarantees exactly one separator between the folder and the model.
        Dim strFolder As String = GetModelsFolder(m_iSelectedLibrary) & m_strSelectedFolder
        If Not strFolder.EndsWith("\") Then strFolder = strFolder & "\"
        ShowPreviewFile(ViewportLayout1, strFolder & m_strSelectedElement & ".ics")
    End Sub

    Private Sub ViewportLayout1_DoubleClick(sender As Object, e As EventArgs) Handles ViewportLayout1.DoubleClick
        ViewportLayout1.ZoomFit()
        ViewportLayout1.Invalidate()
    End Sub

End Class
