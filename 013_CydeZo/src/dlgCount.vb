' Lets the user edit naming prefixes, suffixes, a starting code count and a set of on/off marking
' options, keeping them between runs in the user's Visual Basic registry settings. Load fills
' every control from the stored values, and only the OK path (button or Ctrl+Enter) writes them
' back and sets Accepted. Escape, Cancel or the close box leave the stored options untouched.
' Every way of closing saves the window position.
Imports System.ComponentModel
Public Class dlgCount

    ''' <summary>
    ''' Set only in btnOk_Click, so it stays False on every other way of closing.
    ''' </summary>
    Private m_bAccepted As Boolean

    Public Sub New()
        ' Runs before InitializeComponent, so whatever it sets is already in place when the
        ' controls are created.
        setActiveLanguage()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Callers read this after the dialog closes to tell OK apart from a cancel.
    ''' </summary>
    Public ReadOnly Property Accepted As Boolean
        Get
            Return m_bAccepted
        End Get
    End Property

    ''' <summary>
    ''' Receives keys even while a text box has focus, because Load sets KeyPreview.
    ''' </summary>
    Private Sub dlgForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Only Ctrl+Enter confirms, so a plain Enter in a text box does not close the dialog.
            If e.Control Then
                ' Goes through the same handler as the button, so the save and Accepted logic
                ' lives in one place.
                btnOk_Click(btnOk, New System.EventArgs)
            Else
            End If
        End If
    End Sub

    Private Sub dlgCount_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        ' Empty strings are the defaults, so on first use every text field starts blank and the
        ' start count starts at "0".
        txtCabPrefix.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "CabPrefix", "")
        txtCabSuffix.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "CabSuffix", "")
        txtPrefix.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "Prefix", "")
        txtSuffix.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "Suffix", "")
        txtCodePrefix.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "CodePrefix", "")
        txtCodeSuffix.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "CodeSuffix", "")
        txtCodeStartCnt.Text = GetSetting("JalsarioEng-MarkElements", "Dialog", "CodeStartCnt", "0")
        ' Any nonzero stored number counts as checked, and a missing value falls back to 0, which
        ' leaves the toggle off.
        ToggleSetCabinetName.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "SetCabinetName", 0)) <> 0)
        ToggleSetPanelPN.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "SetPanelPN", 0)) <> 0)
        ToggleLockPN.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "LockPN", 0)) <> 0)
        ToggleDescrByName.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "PanelDescrByName", 0)) <> 0)
        ToggleOKEIDByCabinet.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "SetIDByCabinet", 0)) <> 0)
        ToggleSetCabDescription.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "SetCabDescription", 0)) <> 0)
        ToggleSetCabPNByName.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "SetCabPartNumberByName", 0)) <> 0)
        ToggleAlwaysCount.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "AlwaysCountParts", 0)) <> 0)
        ToggleSetCabPN.Checked = (Val(GetSetting("JalsarioEng-MarkElements", "Dialog", "SetCabPartNumber", 0)) <> 0)

        ' Lets the form see Escape and Ctrl+Enter before the focused control handles them.
        Me.KeyPreview = True
        btnOk.Focus()
    End Sub

    Private Sub dlgCount_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, including cancel, so the window position is stored even when
        ' the options are not.
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "Left", Me.Left)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "CabPrefix", txtCabPrefix.Text)
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "CabSuffix", txtCabSuffix.Text)
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "Prefix", txtPrefix.Text)
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "Suffix", txtSuffix.Text)
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "CodePrefix", txtCodePrefix.Text)
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "CodeSuffix", txtCodeSuffix.Text)
        ' Passing the text through Val stores a plain number, so "12abc" is saved as "12" and
        ' "abc" as "0".
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "CodeStartCnt", CStr(Val(txtCodeStartCnt.Text)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetCabinetName", CStr(Val(ToggleSetCabinetName.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetPanelPN", CStr(Val(ToggleSetPanelPN.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "LockPN", CStr(Val(ToggleLockPN.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "PanelDescrByName", CStr(Val(ToggleDescrByName.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetIDByCabinet", CStr(Val(ToggleOKEIDByCabinet.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetCabDescription", CStr(Val(ToggleSetCabDescription.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetCabPartNumberByName", CStr(Val(ToggleSetCabPNByName.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "AlwaysCountParts", CStr(Val(ToggleAlwaysCount.Checked)))
        SaveSetting("JalsarioEng-MarkElements", "Dialog", "SetCabPartNumber", CStr(Val(ToggleSetCabPN.Checked)))
        ' Set before Close so that Accepted is already True when the caller regains control.
        m_bAccepted = True
        Me.Close()
    End Sub
End Class
