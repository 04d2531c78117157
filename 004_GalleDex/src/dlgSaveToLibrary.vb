''' <summary>
''' Chooses the library an element is saved into. SelectedLibrary is the chosen library's index
''' (0 doors, 1 drawer bodies, 2 drawer frontals, 3 panels), -1 when the dialog is cancelled.
''' </summary>
Public Class dlgSaveToLibrary

    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp
    Private m_iSelectedLibrary As Integer = -1

    Public Sub New()

        Utils.setActiveLanguage()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public WriteOnly Property ICBaseApp As interop.ValvaVik.IZBaseApp
        Set(value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    Public ReadOnly Property SelectedLibrary As Integer
        Get
            SelectedLibrary = m_iSelectedLibrary
        End Get
    End Property

    Private Sub dlgSaveToLibrary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = My.Resources.SN_OIKEMALIB
        btnOk.Image = My.Resources.accept_32
        btnCancel.Image = My.Resources.cancel_32
        ListLibraries.Items.Clear()
        For iLib As Integer = 0 To LIBRARY_COUNT - 1
            ListLibraries.Items.Add(GetLibraryName(iLib))
        Next
        ListLibraries.SelectedIndex = 0
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        m_iSelectedLibrary = ListLibraries.SelectedIndex
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ListLibraries_DoubleClick(sender As Object, e As EventArgs) Handles ListLibraries.DoubleClick
        If ListLibraries.SelectedIndex >= 0 Then btnOk_Click(btnOk, EventArgs.Empty)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        m_iSelectedLibrary = -1
        Me.Close()
    End Sub

End Class
