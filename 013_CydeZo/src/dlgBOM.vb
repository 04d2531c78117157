' Partial form declaration for a dialog that holds its designer-declared controls (labels,
' toolstrip buttons, drop-down menus, a checkbox and a tooltip), private state fields, Excel
' worksheet references and a user32 SetFocus import. Dispose releases the designer's components
' container before the base form does its own cleanup.
Imports System.Runtime.InteropServices
Imports Infragistics.Documents.Excel
Imports interop.ValvaVik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgBOM
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if releasing the components throws, so the
        ' base form's resources are still freed.
        Try
            ' Components are released only on an explicit Dispose (disposing True), because during
            ' finalization other managed objects may already have been collected. The null check
            ' covers a form whose designer created no container.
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
    ''' WithEvents lets Handles clauses in this partial class bind to these controls' events.
    ''' </summary>
    Friend WithEvents lblPartNumber As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tsCheckElements As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsLockUnlock As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TsLockPN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnlockPartNumbersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents tsBtnCreateBOMDrawers As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetFiltersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnlockByFENLENORToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToggleAssAsPart As System.Windows.Forms.CheckBox
    Friend WithEvents tsbtnMarkElement As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents MenuMarkAllElements As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMarkByCabinet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsBtnCreateBOMCabinets As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ExportCabinetBOMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportHardwareBOMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCabinetListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCoverListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportPicturesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private m_bOnInit As Boolean
    Private m_bDontUpdateDialog As Boolean

    Private m_objPage As Object

    Private m_iPrecision As Integer
    Private m_objSelectedTShape As Object


    Private m_bCustomDataChanged As Boolean
    Private m_iCountPartsToExport As Integer

    Private m_bEleborateUnmarkedParts As Boolean

    Private m_cIZApp As IZBaseApp
    Private m_cIZSceneDoc As IZSceneDoc

    Private m_bExportFeatureData As Boolean

    ''' <summary>
    ''' These are Infragistics Excel Worksheet references, which stay Nothing until assigned.
    ''' </summary>
    Private m_cWorkSheetHWPrices As Worksheet
    Private m_cWorkSheetMaterialPrices As Worksheet

    Private m_cWorkSheetMaterialData As Worksheet


    ''' <summary>
    ''' This fixed version string is kept as a constant, so every reader gets the same value.
    ''' </summary>
    Private Const EXPORT_VERSION As String = "20.0"

    ''' <summary>
    ''' This binds to the Win32 SetFocus export in user32. It takes a window handle and returns the
    ''' handle that previously had focus, or zero on failure.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

End Class
