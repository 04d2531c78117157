#Region "Imports"
Imports interop.ValvaVik

#End Region

Public Class dlgUpdatingHW

    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp                      'Reference to CAD

    ''' <summary>
    ''' setActiveLanguage must stay ahead of InitializeComponent, whose ApplyResources calls read
    ''' the localized resources once, so a later language change would not reach these controls.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        Call setActiveLanguage()                    'Imposta lingua attiva per form
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True


    End Sub

    'Write only
    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal Value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = Value
        End Set
    End Property

    '=======================================================================================================
    ' Event Sub of private type
    '=======================================================================================================
    '*************************************************************************************************************
    'Name           : btnCancel_Click
    'Purpose        : Procedure di gestione del click sul bottone btnCancel
    'Returns        : Void
    '*************************************************************************************************************
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' No DialogResult is set here, so a ShowDialog caller gets Cancel, the same as from Escape
        ' or the timer.
        Me.Close()
    End Sub
    '*************************************************************************************************************
    'Name           : TimerCloseDialod_Tick
    'Purpose        : Sub di chiusura in automatico del dlg
    'Returns        : Void
    '*************************************************************************************************************
    Private Sub TimerCloseDialod_Tick(sender As Object, e As EventArgs) Handles TimerCloseDialod.Tick
        ' Interval is 1000, so this closes about one second after the timer is enabled.
        Me.Close()
    End Sub

    Private Sub dlgForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim key = e.KeyCode
        If (key = Keys.Escape) Then
            Me.Close()
        ElseIf (key = Keys.Enter) Then
            If (e.Control) Then

            Else

            End If
        End If
    End Sub

    '=============================================================================================================
    ' Sub of private type
    '=============================================================================================================
    '*************************************************************************************************************
    'Name           : SetDialogPosition
    'Purpose        : Procedure imposta la posizione del dlg rispetto al Frame della CAD
    'Returns        : Void
    '*************************************************************************************************************
    Private Sub SetDialogPosition()
        ' Any failure, such as ICBaseApp not yet set, is swallowed and the dialog keeps its
        ' current position.
        Try
            Dim cIZFrame As interop.ValvaVik.IZFrame

            cIZFrame = m_cIZBaseApp.Frame
            Dim iWLeft As Int32
            Dim iWTop As Int32
            Dim iWRight As Int32
            Dim iWBottom As Int32
            Dim iLeft As Int32
            Dim iTop As Int32

            ' Only the top-left corner is tested; iWBottom is treated as the smaller vertical
            ' value and iWTop as the larger.
            cIZFrame.GetWindowRect(iWLeft, iWBottom, iWRight, iWTop)
            iLeft = Me.Left
            iTop = Me.Top
            If (iLeft < iWLeft) Or (iLeft > iWRight) Then
                iLeft = (iWLeft + iWRight) / 2 - (Me.Width) / 2
            End If
            If (iTop > iWTop) Or (iTop < iWBottom) Then
                iTop = (iWTop + iWBottom) / 2 - (Me.Height) / 2
            End If
            Me.Left = iLeft
            Me.Top = iTop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dlgUpdatingHW_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Ridimensiona le immagini dei bottoni
        Call HighDpiHelper.AdjustControlImagesDpiScale(Me)

        ' Runs in Load, before the form is first shown and after its size is set, since centering
        ' uses Width and Height.
        Call SetDialogPosition()
    End Sub
End Class
