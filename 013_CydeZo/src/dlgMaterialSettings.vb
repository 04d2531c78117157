' Shows a dialog of on/off switches that decide which material details get overwritten, and keeps
' them in the per-user Visual Basic settings store under one application name. The Load handler
' reads the switches for three groups (Overwrite, OverwriteBorders, OverwriteCovers), each with
' the same six keys. Only btnOk writes those groups back. FormClosing runs on every close and
' stores the window position and the ShowDialog switch.
Imports System.Windows.Forms

Public Class dlgMaterialSettings

    Public Sub New()
        ' Runs before InitializeComponent, so whatever language it sets is already in effect when
        ' the controls are created.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub dlgMaterialSettings_Load(sender As Object, e As EventArgs) Handles Me.Load

        HighDpiHelper.AdjustControlImagesDpiScale(Me)

        ' The default of 1 means a key that was never saved shows as checked. Val turns the stored
        ' string into a number, so only a value that reads as zero (including non-numeric text)
        ' unchecks the switch.
        ToggleShowDialog.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Dialog", "ShowDialog", 1)) = 0

        ' Each group uses the same six key names that btnOk_Click writes. A key renamed in only
        ' one of the two places silently falls back to the default of checked.
        ToggleBOM.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "BOMInfo", 1)) = 0
        ToggleDiscard.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "Discard", 1)) = 0
        ToggleGrainDirection.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "GrainDir", 1)) = 0
        ToggleOverDim.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "OverDim", 1)) = 0
        TogglePrice.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "Price", 1)) = 0
        ToggleUOM.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "UOM", 1)) = 0

        '-----------------------------
        ToggleBOMBord.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "BOMInfo", 1)) = 0
        ' Borders group: the same keys as the Overwrite group, read from the OverwriteBorders
        ' section so each group keeps its own values.
        ToggleDiscardBord.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "Discard", 1)) = 0
        ToggleGrainDirectionBord.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "GrainDir", 1)) = 0
        ToggleOverDimBord.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "OverDim", 1)) = 0
        TogglePriceBord.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "Price", 1)) = 0
        ToggleUOMBord.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "UOM", 1)) = 0

        '-----------------------------
        ToggleBOMCov.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "BOMInfo", 1)) = 0
        ToggleDiscardCov.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "Discard", 1)) = 0
        ToggleGrainDirectionCov.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "GrainDir", 1)) = 0
        ToggleOverDimCov.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "OverDim", 1)) = 0
        TogglePriceCov.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "Price", 1)) = 0
        ToggleUOMCov.Checked = Not Val(GetSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "UOM", 1)) = 0
        ''------------------------------------

    End Sub

    Private Sub dlgMaterialSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel and the title-bar close button, so position and
        ' ShowDialog persist even when the overwrite switches are discarded. Top and Left are
        ' written here but not read anywhere in this class.
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Dialog", "Top", Me.Top)
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Dialog", "Left", Me.Left)
        ' Converting a Boolean in VB gives True as -1 and False as 0. A checked switch is
        ' therefore stored as "-1", and Load reads Val("-1") = -1, which is non-zero and restores
        ' checked.
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Dialog", "ShowDialog", Int(ToggleShowDialog.Checked))
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' The overwrite switches are stored only when OK is pressed, so closing any other way
        ' leaves the earlier values in the store.
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "BOMInfo", Int(ToggleBOM.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "Discard", Int(ToggleDiscard.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "GrainDir", Int(ToggleGrainDirection.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "OverDim", Int(ToggleOverDim.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "Price", Int(TogglePrice.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "Overwrite", "UOM", Int(ToggleUOM.Checked))

        '-----------------------------
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "BOMInfo", Int(ToggleBOMBord.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "Discard", Int(ToggleDiscardBord.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "GrainDir", Int(ToggleGrainDirectionBord.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "OverDim", Int(ToggleOverDimBord.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "Price", Int(TogglePriceBord.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteBorders", "UOM", Int(ToggleUOMBord.Checked))

        '-----------------------------
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "BOMInfo", Int(ToggleBOMCov.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "Discard", Int(ToggleDiscardCov.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "GrainDir", Int(ToggleGrainDirectionCov.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "OverDim", Int(ToggleOverDimCov.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "Price", Int(TogglePriceCov.Checked))
        SaveSetting("JalsarioEng-BOMMaterialSetting", "OverwriteCovers", "UOM", Int(ToggleUOMCov.Checked))


        ' DialogResult is set before Close so the caller sees OK. Close also raises FormClosing,
        ' which then saves the position and ShowDialog as well.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
