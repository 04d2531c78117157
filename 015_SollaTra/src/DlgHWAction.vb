' Shows a dialog where the user picks suppression options for structural and cosmetic hardware and
' a BOM state, then passes them to the Hardware object's ApplySuppBOMState. The caller must set
' ICBaseApp and Hardware first, because positioning reads the app frame and Apply calls into
' Hardware. On load, the last saved position is read back and pulled onto the frame if it lies
' outside. OK and Apply save the position again. Apply applies without closing, while OK only
' closes.
Imports interop.ValvaVik

Public Class dlgHWAction

    Private m_cIZBaseApp As IZBaseApp
    Private m_cHardware As Hardware

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Public WriteOnly Property ICBaseApp() As IZBaseApp
        Set(ByVal value As IZBaseApp)

            m_cIZBaseApp = value

        End Set
    End Property

    Public WriteOnly Property Hardware() As Hardware
        Set(ByVal value As Hardware)

            m_cHardware = value

        End Set
    End Property
    Private Sub SetDialogPosition()

        Try
            Dim cIu As IZFrame = m_cIZBaseApp.Frame
            Dim iLeft As Integer
            Dim iTop As Integer
            Dim iRight As Integer
            Dim iBottom As Integer

            cIu.GetWindowRect(iLeft, iTop, iRight, iBottom)

            Dim iDlgLeft As Integer
            Dim iDlgTop As Integer

            iDlgLeft = Me.Left
            iDlgTop = Me.Top
            'If we are outside of the frame, center the dialog on it
            If (iDlgLeft < iLeft) Or (iDlgLeft > iRight) Then
                ' The dialog is centred on the frame, e.g. a frame spanning 0 to 1000 and a width
                ' of 300 give 350. The Double result is rounded into the Integer.
                iDlgLeft = (iLeft + iRight) / 2 - Me.Width / 2
            End If
            If (iDlgTop > iBottom) Or (iDlgTop < iTop) Then
                iDlgTop = (iBottom + iTop) / 2 - Me.Height / 2
            End If
            Me.Left = iDlgLeft
            Me.Top = iDlgTop
        Catch ex As Exception

        End Try

    End Sub

    Private Sub dlgHWAction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Scale icon size based on current DPI
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        'Allow the keypress event to fire up
        Me.KeyPreview = True
        ' Val turns the stored string into a number. With no saved value the current position is
        ' the default, so a first run keeps the designer's placement.
        Me.Top = Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Left", Me.Left))
        Me.SetDialogPosition()
        Me.lblCosmetic.Text = My.Resources.SN_HWTYPE_COSMETIC
        Me.lblStructural.Text = My.Resources.SN_HWTYPE_STRUCTURAL
        ComboStructSupp.SelectedIndex = 0
        ComboCosmSupp.SelectedIndex = 0
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'If we are closing here save the position of the dialog
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Left", Me.Left)
        ' Index 0 in both combos plus no BOM change means nothing to apply, so DialogResult stays
        ' unset and the caller does not see OK.
        If ComboStructSupp.SelectedIndex = 0 And ComboCosmSupp.SelectedIndex = 0 And CheckBOMNoChange.Checked Then
        Else
            DialogResult = DialogResult.OK
        End If
        Me.Close()


    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        'Save the position of the dialog
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Left", Me.Left)
        If ComboStructSupp.SelectedIndex = 0 And ComboCosmSupp.SelectedIndex = 0 And CheckBOMNoChange.Checked Then
        Else
            ' 0 leaves the BOM state unchanged, 1 turns it on and 2 turns it off.
            Dim lBOMState As Integer = 0
            If CheckBOMOn.Checked Then
                lBOMState = 1
            ElseIf CheckBOMOff.Checked Then
                lBOMState = 2
            End If

            m_cHardware.ApplySuppBOMState(ComboStructSupp.SelectedIndex, ComboCosmSupp.SelectedIndex, lBOMState, ToggleCountOnlyHW.Checked)
        End If

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

End Class
