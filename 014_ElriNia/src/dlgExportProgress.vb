''' <summary>
''' Progress dialog for the export, placed over the host application's frame window. The constructor
''' calls setActiveLanguage before InitializeComponent builds the controls. ICBaseApp must be set
''' before the form loads, because Load calls SetDialogPosition, which reads the frame's rectangle.
''' If it is unset, that exception is swallowed and the form keeps its own position. A left or top
''' edge outside the frame's horizontal or vertical extent is recentred on the frame. For example,
''' with a frame from 0 to 1000 and a form 200 wide at left 1200, the new left is (0+1000)/2 − 100 =
''' 400. Cancel disposes the progress bar, then closes the form.
''' </summary>
Public Class dlgExportProgress

    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

    '======================================================================
    'Inizializzazione
    'INPUT
    'RETURN
    'NOTES
    '
    '======================================================================
    Public Sub New()
        Call setActiveLanguage()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

    '======================================================================
    'IZBaseApp
    'INPUT
    'RETURN
    'NOTES
    '
    '======================================================================
    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    '======================================================================
    'Set Form position
    'INPUT
    '
    'RETURN
    '
    'NOTES
    '      setPosition
    '======================================================================
    Private Sub SetDialogPosition()
        Try
            Dim cIZFrame As interop.ValvaVik.IZFrame
            cIZFrame = m_cIZBaseApp.Frame
            Dim iRight As Integer
            Dim iBottom As Integer
            Dim iLeft As Integer
            Dim iTop As Integer
            cIZFrame.GetWindowRect(iLeft, iTop, iRight, iBottom)

            Dim iFormLeft As Integer
            Dim iFormTop As Integer
            iFormLeft = Me.Left
            iFormTop = Me.Top

            If iFormLeft < iLeft Or iFormLeft > iRight Then
                iFormLeft = ((iLeft + iRight) / 2) - Me.Width / 2
            End If

            If iFormTop > iBottom Or iFormTop < iTop Then
                iFormTop = ((iBottom + iTop) / 2) - Me.Height / 2
            End If
            Me.Left = iFormLeft
            Me.Top = iFormTop
        Catch ex As Exception

        End Try
    End Sub

    '======================================================================
    'Form loading event
    'INPUT:
    '   sender              : source object
    '   e                   : event arguments
    'RETURN:
    '   [void]
    'NOTES
    '
    '======================================================================
    Private Sub dlgExportProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        Call SetDialogPosition()
    End Sub

    '
    '   MODULO   : btnCancel_Click
    '   Input    : 
    '   Output   :
    '   Descr.   : 
    '
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Call ProgressBar.Dispose()
        Me.Close()
    End Sub

End Class
