' Designer part of a form that disposes its component container on close and holds one label plus
' private state for initialisation, a page object, a part count, CAD application and scene
' handles, and an exporter.
#Region " Imports "

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgExportQCAM
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on explicit disposal and only if any were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Being in Finally, base disposal still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label

#Region " Member variables "
    ' stato maschera
    Private m_bOnInit As Boolean
    Private m_objPage As Object ' UltraTabPageControl
    Private m_iCountPartsToExport As Integer

    ' applicazione IronCAD
    Private m_cIZApp As interop.ValvaVik.IZBaseApp
    Private m_cIZSceneDoc As interop.ValvaVik.IZSceneDoc

    Private m_cElriNiaToCAM As ExportToQCAM
#End Region

End Class
