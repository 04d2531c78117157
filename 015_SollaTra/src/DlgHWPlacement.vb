' Declares fields of a designer-generated Windows Forms dialog: input controls, private Boolean
' flags, object references and a Win32 SetFocus import, with no logic of its own.
Imports GARDENIASafeLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgHWPlacement
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label10 As Label
    Friend WithEvents txtConfZ As TextBox
    Friend WithEvents btnPreview As Button
    Friend WithEvents ComboHWType As ComboBox
    ''' <summary>
    ''' The mirror toggle is an Infragistics UltraCheckEditor, while the single-placement toggle is
    ''' a standard CheckBox.
    ''' </summary>
    Friend WithEvents ToggleMirror As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ToggleSinglePlacement As CheckBox
    Friend WithEvents lblOffsetCnt As Label
    Friend WithEvents txtOffsetCnt As TextBox

#Region "Members"
   Private m_bOnInit As Boolean
   Private m_bConfirmed As Boolean
   Private m_bOnEdit As Boolean
   Private m_bDontUpdateGrid As Boolean
   Private m_bDontUpdateItems As Boolean
   Private m_bDisplayHWTree As Boolean
   Private m_dPanelLength As Double
   Private m_objTShapeToAnalyze As Object
   Private m_cHardware As Hardware
   Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

#End Region

#Region "Win32 API"
   ''' <summary>
   ''' SetFocus gives keyboard focus to the window with the given handle and returns the previously
   ''' focused window's handle; both are typed Integer here.
   ''' </summary>
   Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

#End Region

End Class
