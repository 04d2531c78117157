' Holds the designer part of a hardware-replacement dialog form: its child controls and the
' private state that the rest of the partial class works with. Three tree views sit in a tab
' control, one each for hardware type, components and reload, next to a library tree, an entry
' editor, a type combo box and preview, apply and info buttons. Each of those three trees has a
' pair of node fields, one named structured and one cosmetic.
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgHWReplacement
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form dispose its handle and controls even if disposing the
        ' component container throws.
        Try
            ' Managed components are released only on an explicit Dispose, not from the finalizer;
            ' components stays Nothing when the designer placed no non-visual components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers elsewhere in the class attach to these controls with Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents TreeHWComp As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents txtNewElement As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents TreeLibrary As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents tsProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents ComboHWType As System.Windows.Forms.ComboBox
    Friend WithEvents UltraTabMain As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents TreeHWType As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents btnPreviewType As System.Windows.Forms.Button
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents TreeHWReload As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ToggleReload As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnPreviewReload As System.Windows.Forms.Button

#Region "VARIABLES"

    Private m_bOnInit As Boolean
    Private m_cHardware As Hardware
    Private m_cHardwareList As Hashtable
    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until assigned, so check them before reading
    ''' their length or indexing.
    ''' </summary>
    Private m_objSelectedTShapes() As Object
    Private m_LinkedElements() As interop.ValvaVik.IZElement

    ''' <summary>
    ''' These node references stay Nothing until code elsewhere in the class assigns them.
    ''' </summary>
    Private m_cNodeHWTypeStructured As UltraTreeNode
    Private m_cNodeHWTypeCosmetic As UltraTreeNode
    Private m_cNodeHWCompStructured As UltraTreeNode
    Private m_cNodeHWCompCosmetic As UltraTreeNode
    Private m_cNodeHWReloadStructured As UltraTreeNode
    Private m_cNodeHWReloadCosmetic As UltraTreeNode

    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

#End Region

    ''' <summary>
    ''' Calls the Win32 SetFocus function directly, passing the window handle as a 32-bit Integer.
    ''' It returns the handle of the window that had focus before, or zero.
    ''' </summary>
    Private Declare Ansi Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

End Class
