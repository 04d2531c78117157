' Shows a modal dialog that lets the user pick one of four texture actions, coded 0 to 3 and read
' through ActionSelected after the dialog closes with OK. On load it restores the last saved
' position, then recentres the dialog on the application frame if that position lies outside it.
' ICBaseApp must be set before showing; otherwise the frame lookup throws and repositioning is
' silently skipped.
Imports interop

Public Class dlgSetTexture

    Private m_iActionSelected As Integer


    Public ReadOnly Property ActionSelected() As Integer
        Get
            Return m_iActionSelected
        End Get
    End Property


    Public Sub New()
        Utils.setActiveLanguage()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Dim m_cIZBaseApp As ValvaVik.IZBaseApp


    Public WriteOnly Property ICBaseApp() As ValvaVik.IZBaseApp
        Set(ByVal value As ValvaVik.IZBaseApp)
            Me.m_cIZBaseApp = value
        End Set
    End Property


    Private Sub SetDialogPosition()
        Dim iLeft As Integer
        Dim iRight As Integer
        Dim iTop As Integer
        Dim iBottom As Integer
        Dim iLeftDlg As Integer
        Dim iTopDlg As Integer

        Try

            Dim cIZFrame As ValvaVik.IZFrame = Me.m_cIZBaseApp.Frame

            Call cIZFrame.GetWindowRect(iLeft, iTop, iRight, iBottom)

            iLeftDlg = Me.Left
            iTopDlg = Me.Top

            ' Only the dialog's top-left corner is tested against the frame, so a dialog may still
            ' overhang the frame's edges; e.g. frame 0 to 1000 and width 200 give a centred left
            ' of 400.
            If (iLeftDlg < (iLeft) Or iLeftDlg > iRight) Then
                iLeftDlg = CType((((iLeft + iRight) / 2) - (Me.Width / 2)), Integer)
            End If

            If (iTopDlg > iBottom Or iTopDlg < iTop) Then
                iTopDlg = CType((((iBottom + iTop) / 2) - (Me.Height / 2)), Integer)
            End If

            Me.Left = iLeftDlg
            Me.Top = iTopDlg
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dlgSetTexture_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        ' The saved position is applied first so SetDialogPosition can validate it against the
        ' current frame.
        Me.Top = Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioEng-HWAction", "Dialog", "Left", Me.Left))
        SetDialogPosition()
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-HWAction", "Dialog", "Left", Me.Left)

        ' The first checked option wins, and none checked yields 3.
        If Me.CheckShowTextures.Checked Then
            m_iActionSelected = 0
        ElseIf Me.CheckHideTextures.Checked Then
            m_iActionSelected = 1
        ElseIf Me.ChackShowLatoAppoggio.Checked Then
            m_iActionSelected = 2
        Else
            m_iActionSelected = 3
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' Cancel neither saves the position nor changes ActionSelected.
        Me.Close()
    End Sub
End Class
