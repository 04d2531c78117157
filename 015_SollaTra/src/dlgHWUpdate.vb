''' <summary>
''' Lets the user pick how hardware is updated, and returns DialogResult.OK only through the OK
''' button or Ctrl+Enter. On load it restores the last saved position from the user settings. It
''' then uses the host application object set through ICBaseApp to recenter itself over the host
''' frame window on each axis where it lies outside. Hovering or moving over each option shows that
''' option's description in lblInfo, and the message labels clear it.
''' </summary>
Public Class dlgHWUpdate
    ''' <summary>
    ''' Host application whose frame bounds SetDialogPosition reads; if it is not assigned through
    ''' ICBaseApp before Load, reading Frame fails and the catch leaves the restored position as it
    ''' is.
    ''' </summary>
    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp
    Sub New()
        Utils.setActiveLanguage()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere eventuali codici di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>
    ''' Gets keys from any child control because Load sets KeyPreview. Escape closes without setting
    ''' DialogResult, and Enter acts like OK only with Ctrl held.
    ''' </summary>
    Private Sub dlgForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If e.Control = True Then
                'dai' un click sul button
                btnOk_Click(btnOk, New EventArgs)
            End If
        End If
    End Sub

    Private Sub SetDialogPosition()
        'Cerca la posizione della window di ironcad e la setta, se jalsario non è visibile
        Try
            Dim IcFrame As interop.ValvaVik.IZFrame = m_cIZBaseApp.Frame
            Dim L, T, R, B As Integer
            ' The bounds come back in the order left, B, right, T, so the vertical check below
            ' treats T as the larger value and B as the smaller.
            IcFrame.GetWindowRect(L, B, R, T)
            Dim DL As Integer = Me.Left
            Dim DT As Integer = Me.Top
            ' Each axis is corrected on its own: with L=0, R=1000 and a 400-wide dialog at
            ' Left=1200, Left becomes 1000/2 - 400/2 = 300, while an in-range Top is kept.
            If ((DL < L) Or (DL > R)) Then
                DL = CInt((L + R) / 2 - Me.Width / 2)
            End If
            If ((DT > T) Or (DT < B)) Then
                DT = CInt((T + B) / 2 - Me.Height / 2)
            End If
            Me.Left = DL
            Me.Top = DT
        Catch ex As Exception
            'Esce senza impostare la posizione della form. La form viene caricata in posizione settata nell'initializecomponent
        End Try
    End Sub

    Private Sub dlgHWUpdate_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call HighDpiHelper.AdjustControlImagesDpiScale(Me)
        Me.KeyPreview = True
        ' The current position is the default, and Val turns a non-numeric stored value into 0.
        ' Restoring runs before SetDialogPosition so that a saved position away from the host
        ' window still gets recentered.
        Top = CInt(Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Top", CStr(Me.Top))))
        Left = CInt(Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Left", CStr(Me.Left))))

        'Cerca lo schermo in cui iniziare e la posizione di ironcad shermata principale
        Call SetDialogPosition()

        'Riposiziona i bottoni?
        btnCancel.Image = My.Resources.cancel_32
        btnOk.Image = My.Resources.accept_32
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only checking calls SetUpdateHWDialogActive(True); unchecking calls nothing.
    ''' </summary>
    Private Sub ToggleDisableDialog_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleDisableDialog.CheckedChanged
        'ToggleDisableDialog
        If ToggleDisableDialog.Checked = True Then
            Utils.SetUpdateHWDialogActive(True)
        End If
    End Sub


    ''' <summary>
    ''' Runs on MouseHover despite its name, as do the other CheckedChanged handlers below.
    ''' </summary>
    Private Sub CheckUpdateBOM_CheckedChanged(sender As Object, e As EventArgs) Handles CheckUpdateBOM.MouseHover
        lblInfo.Text = My.Resources.SN_ACTIONINFO_UPDATEHWBOM
    End Sub

    ''' <summary>
    ''' Sets the same text as the matching MouseHover handler, so the description also updates while
    ''' the pointer moves.
    ''' </summary>
    Private Sub CheckUpdateHW_MouseMove(sender As Object, e As MouseEventArgs) Handles CheckUpdateHW.MouseMove
        lblInfo.Text = My.Resources.SN_ACTIONINFO_UPDATEHW
    End Sub

    Private Sub CheckUpdateHW_CheckedChanged(sender As Object, e As EventArgs) Handles CheckUpdateHW.MouseHover
        lblInfo.Text = My.Resources.SN_ACTIONINFO_UPDATEHW
    End Sub


    Private Sub CheckForceUpdateHW_MouseMove(sender As Object, e As MouseEventArgs) Handles CheckForceUpdateHW.MouseMove
        lblInfo.Text = My.Resources.SN_ACTIONINFO_FORCEUPDATEHW
    End Sub

    Private Sub CheckForceUpdateHW_CheckedChanged(sender As Object, e As EventArgs) Handles CheckForceUpdateHW.MouseHover
        lblInfo.Text = My.Resources.SN_ACTIONINFO_FORCEUPDATEHW
    End Sub

    Private Sub CheckForceAndReloadHW_MouseMove(sender As Object, e As MouseEventArgs) Handles CheckForceAndReloadHW.MouseMove
        lblInfo.Text = My.Resources.SN_ACTIONINFO_FORCERELOADHW
    End Sub

    Private Sub CheckForceAndReloadHW_CheckedChanged(sender As Object, e As EventArgs) Handles CheckForceAndReloadHW.MouseHover
        lblInfo.Text = My.Resources.SN_ACTIONINFO_FORCERELOADHW
    End Sub

    Private Sub ToggleApplyDrill_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleApplyDrill.MouseHover
        'tooltop è visibile al passaggio del mouse?
        lblInfo.Text = My.Resources.SN_ACTIONINFO_DRILLAFTER
    End Sub

    Private Sub ToggleApplyDrill_MouseMove(sender As Object, e As MouseEventArgs) Handles ToggleApplyDrill.MouseMove
        'Se il tooltip non è visibile altrimenti appare e scompare.
        lblInfo.Text = My.Resources.SN_ACTIONINFO_DRILLAFTER
    End Sub

    ''' <summary>
    ''' An empty text clears the description when the pointer is over the message label or lblDummy.
    ''' </summary>
    Private Sub lblMsg_MouseHover(sender As Object, e As EventArgs) Handles lblMsg.MouseHover, lblDummy.MouseHover
        lblInfo.Text = ""
    End Sub

    Private Sub lblMsg_MouseMove(sender As Object, e As EventArgs) Handles lblMsg.MouseMove, lblDummy.MouseMove
        lblInfo.Text = ""
    End Sub
End Class
