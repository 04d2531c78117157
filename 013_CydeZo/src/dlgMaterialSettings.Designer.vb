Imports Infragistics.Win.UltraWinTabControl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMaterialSettings
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificato in Progettazione Windows Form.  
    'Non modificarlo nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMaterialSettings))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TogglePrice = New System.Windows.Forms.CheckBox()
        Me.ToggleUOM = New System.Windows.Forms.CheckBox()
        Me.ToggleGrainDirection = New System.Windows.Forms.CheckBox()
        Me.ToggleDiscard = New System.Windows.Forms.CheckBox()
        Me.ToggleOverDim = New System.Windows.Forms.CheckBox()
        Me.ToggleBOM = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TogglePriceBord = New System.Windows.Forms.CheckBox()
        Me.ToggleUOMBord = New System.Windows.Forms.CheckBox()
        Me.ToggleGrainDirectionBord = New System.Windows.Forms.CheckBox()
        Me.ToggleDiscardBord = New System.Windows.Forms.CheckBox()
        Me.ToggleOverDimBord = New System.Windows.Forms.CheckBox()
        Me.ToggleBOMBord = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TogglePriceCov = New System.Windows.Forms.CheckBox()
        Me.ToggleUOMCov = New System.Windows.Forms.CheckBox()
        Me.ToggleGrainDirectionCov = New System.Windows.Forms.CheckBox()
        Me.ToggleDiscardCov = New System.Windows.Forms.CheckBox()
        Me.ToggleOverDimCov = New System.Windows.Forms.CheckBox()
        Me.ToggleBOMCov = New System.Windows.Forms.CheckBox()
        Me.ToggleShowDialog = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.TabType = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.TabType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabType.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.TogglePrice)
        Me.GroupBox1.Controls.Add(Me.ToggleUOM)
        Me.GroupBox1.Controls.Add(Me.ToggleGrainDirection)
        Me.GroupBox1.Controls.Add(Me.ToggleDiscard)
        Me.GroupBox1.Controls.Add(Me.ToggleOverDim)
        Me.GroupBox1.Controls.Add(Me.ToggleBOM)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TogglePrice
        '
        resources.ApplyResources(Me.TogglePrice, "TogglePrice")
        Me.TogglePrice.Name = "TogglePrice"
        Me.TogglePrice.UseVisualStyleBackColor = True
        '
        'ToggleUOM
        '
        resources.ApplyResources(Me.ToggleUOM, "ToggleUOM")
        Me.ToggleUOM.Name = "ToggleUOM"
        Me.ToggleUOM.UseVisualStyleBackColor = True
        '
        'ToggleGrainDirection
        '
        resources.ApplyResources(Me.ToggleGrainDirection, "ToggleGrainDirection")
        Me.ToggleGrainDirection.Name = "ToggleGrainDirection"
        Me.ToggleGrainDirection.UseVisualStyleBackColor = True
        '
        'ToggleDiscard
        '
        resources.ApplyResources(Me.ToggleDiscard, "ToggleDiscard")
        Me.ToggleDiscard.Name = "ToggleDiscard"
        Me.ToggleDiscard.UseVisualStyleBackColor = True
        '
        'ToggleOverDim
        '
        resources.ApplyResources(Me.ToggleOverDim, "ToggleOverDim")
        Me.ToggleOverDim.Name = "ToggleOverDim"
        Me.ToggleOverDim.UseVisualStyleBackColor = True
        '
        'ToggleBOM
        '
        resources.ApplyResources(Me.ToggleBOM, "ToggleBOM")
        Me.ToggleBOM.Name = "ToggleBOM"
        Me.ToggleBOM.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.TogglePriceBord)
        Me.GroupBox2.Controls.Add(Me.ToggleUOMBord)
        Me.GroupBox2.Controls.Add(Me.ToggleGrainDirectionBord)
        Me.GroupBox2.Controls.Add(Me.ToggleDiscardBord)
        Me.GroupBox2.Controls.Add(Me.ToggleOverDimBord)
        Me.GroupBox2.Controls.Add(Me.ToggleBOMBord)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'TogglePriceBord
        '
        resources.ApplyResources(Me.TogglePriceBord, "TogglePriceBord")
        Me.TogglePriceBord.Name = "TogglePriceBord"
        Me.TogglePriceBord.UseVisualStyleBackColor = True
        '
        'ToggleUOMBord
        '
        resources.ApplyResources(Me.ToggleUOMBord, "ToggleUOMBord")
        Me.ToggleUOMBord.Name = "ToggleUOMBord"
        Me.ToggleUOMBord.UseVisualStyleBackColor = True
        '
        'ToggleGrainDirectionBord
        '
        resources.ApplyResources(Me.ToggleGrainDirectionBord, "ToggleGrainDirectionBord")
        Me.ToggleGrainDirectionBord.Name = "ToggleGrainDirectionBord"
        Me.ToggleGrainDirectionBord.UseVisualStyleBackColor = True
        '
        'ToggleDiscardBord
        '
        resources.ApplyResources(Me.ToggleDiscardBord, "ToggleDiscardBord")
        Me.ToggleDiscardBord.Name = "ToggleDiscardBord"
        Me.ToggleDiscardBord.UseVisualStyleBackColor = True
        '
        'ToggleOverDimBord
        '
        resources.ApplyResources(Me.ToggleOverDimBord, "ToggleOverDimBord")
        Me.ToggleOverDimBord.Name = "ToggleOverDimBord"
        Me.ToggleOverDimBord.UseVisualStyleBackColor = True
        '
        'ToggleBOMBord
        '
        resources.ApplyResources(Me.ToggleBOMBord, "ToggleBOMBord")
        Me.ToggleBOMBord.Name = "ToggleBOMBord"
        Me.ToggleBOMBord.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl3
        '
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.TogglePriceCov)
        Me.GroupBox3.Controls.Add(Me.ToggleUOMCov)
        Me.GroupBox3.Controls.Add(Me.ToggleGrainDirectionCov)
        Me.GroupBox3.Controls.Add(Me.ToggleDiscardCov)
        Me.GroupBox3.Controls.Add(Me.ToggleOverDimCov)
        Me.GroupBox3.Controls.Add(Me.ToggleBOMCov)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'TogglePriceCov
        '
        resources.ApplyResources(Me.TogglePriceCov, "TogglePriceCov")
        Me.TogglePriceCov.Name = "TogglePriceCov"
        Me.TogglePriceCov.UseVisualStyleBackColor = True
        '
        'ToggleUOMCov
        '
        resources.ApplyResources(Me.ToggleUOMCov, "ToggleUOMCov")
        Me.ToggleUOMCov.Name = "ToggleUOMCov"
        Me.ToggleUOMCov.UseVisualStyleBackColor = True
        '
        'ToggleGrainDirectionCov
        '
        resources.ApplyResources(Me.ToggleGrainDirectionCov, "ToggleGrainDirectionCov")
        Me.ToggleGrainDirectionCov.Name = "ToggleGrainDirectionCov"
        Me.ToggleGrainDirectionCov.UseVisualStyleBackColor = True
        '
        'ToggleDiscardCov
        '
        resources.ApplyResources(Me.ToggleDiscardCov, "ToggleDiscardCov")
        Me.ToggleDiscardCov.Name = "ToggleDiscardCov"
        Me.ToggleDiscardCov.UseVisualStyleBackColor = True
        '
        'ToggleOverDimCov
        '
        resources.ApplyResources(Me.ToggleOverDimCov, "ToggleOverDimCov")
        Me.ToggleOverDimCov.Name = "ToggleOverDimCov"
        Me.ToggleOverDimCov.UseVisualStyleBackColor = True
        '
        'ToggleBOMCov
        '
        resources.ApplyResources(Me.ToggleBOMCov, "ToggleBOMCov")
        Me.ToggleBOMCov.Name = "ToggleBOMCov"
        Me.ToggleBOMCov.UseVisualStyleBackColor = True
        '
        'ToggleShowDialog
        '
        resources.ApplyResources(Me.ToggleShowDialog, "ToggleShowDialog")
        Me.ToggleShowDialog.Name = "ToggleShowDialog"
        Me.ToggleShowDialog.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'TabType
        '
        resources.ApplyResources(Me.TabType, "TabType")
        Me.TabType.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabType.Controls.Add(Me.UltraTabPageControl1)
        Me.TabType.Controls.Add(Me.UltraTabPageControl2)
        Me.TabType.Controls.Add(Me.UltraTabPageControl3)
        Me.TabType.Name = "TabType"
        Me.TabType.SharedControlsPage = Me.UltraTabSharedControlsPage1
        resources.ApplyResources(Appearance1, "Appearance1")
        Appearance1.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        UltraTab1.ClientAreaAppearance = Appearance1
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        resources.ApplyResources(Appearance2, "Appearance2")
        Appearance2.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        UltraTab2.ActiveAppearance = Appearance2
        resources.ApplyResources(Appearance3, "Appearance3")
        Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        UltraTab2.ClientAreaAppearance = Appearance3
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        resources.ApplyResources(Appearance4, "Appearance4")
        Appearance4.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        UltraTab3.ClientAreaAppearance = Appearance4
        UltraTab3.TabPage = Me.UltraTabPageControl3
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        Me.TabType.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        Me.TabType.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'dlgMaterialSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.TabType)
        Me.Controls.Add(Me.ToggleShowDialog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMaterialSettings"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.TabType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabType.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToggleShowDialog As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ToggleOverDim As CheckBox
    Friend WithEvents ToggleBOM As CheckBox
    Friend WithEvents btnOk As Button
    Friend WithEvents ToggleGrainDirection As CheckBox
    Friend WithEvents ToggleDiscard As CheckBox
    Friend WithEvents ToggleUOM As CheckBox
    Friend WithEvents TogglePrice As CheckBox
    Friend WithEvents TabType As UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TogglePriceBord As CheckBox
    Friend WithEvents ToggleUOMBord As CheckBox
    Friend WithEvents ToggleGrainDirectionBord As CheckBox
    Friend WithEvents ToggleDiscardBord As CheckBox
    Friend WithEvents ToggleOverDimBord As CheckBox
    Friend WithEvents ToggleBOMBord As CheckBox
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TogglePriceCov As CheckBox
    Friend WithEvents ToggleUOMCov As CheckBox
    Friend WithEvents ToggleGrainDirectionCov As CheckBox
    Friend WithEvents ToggleDiscardCov As CheckBox
    Friend WithEvents ToggleOverDimCov As CheckBox
    Friend WithEvents ToggleBOMCov As CheckBox
End Class
