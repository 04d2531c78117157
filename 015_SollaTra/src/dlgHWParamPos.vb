Imports System.Windows.Forms

''' <summary>
''' Edits the OffsetY and OffsetZ parameters of one hardware shape and updates the page live.
''' </summary>
Public Class dlgHWParamPos

    ' Declara la funzione API SetFocus
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Late-bound, so application.hwnd and page.update are resolved only at run time.
    ''' </summary>
    Private m_objShapeHW As Object

    ' MEMBERS

    Public Sub New()

        ' Dichiarazione necessaria alla finestra di dialogo per caricare
        ' le risorse nella lingua corrente.
        Utils.setActiveLanguage()

        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ' Definisce la Shape associata all'HW
    Public WriteOnly Property HWShape() As Object
        Set(value As Object)
            m_objShapeHW = value
        End Set
    End Property

    Private Sub dlgHWParamPos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim dblOffsetY As Double = 0
        Dim dblOffsetZ As Double = 0

        Call ParamUtils.GetParamInShape(m_objShapeHW, "OffsetY", dblOffsetY, "")
        Call ParamUtils.GetParamInShape(m_objShapeHW, "OffsetZ", dblOffsetZ, "")
        ' Shown with "." because Val reads only "." as the decimal separator.
        txtOffsetY.Text = dblOffsetY.ToString.Replace(",", ".")
        txtOffsetZ.Text = dblOffsetZ.ToString.Replace(",", ".")

    End Sub

    Private Sub dlgHWParamPos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim lngIronCADHWND As Integer

        ' Riprende il focus su IronCAD
        lngIronCADHWND = m_objShapeHW.application.hwnd
        Call apiSetFocus(lngIronCADHWND)

    End Sub

    Private Sub txtOffsetY_TextChanged(sender As Object, e As EventArgs) Handles txtOffsetY.TextChanged

        ' An empty field is skipped rather than written as 0. Each keystroke writes the parameter
        ' and updates the page, so "12,5" becomes "12.5" and then 12.5.
        If Not txtOffsetY.Text = "" Then
            Call ParamUtils.SetLengthParamInShape(m_objShapeHW, "OffsetY", Val(txtOffsetY.Text.Replace(",", ".")), "")
            m_objShapeHW.page.update()
        End If

    End Sub

    Private Sub txtOffsetZ_TextChanged(sender As Object, e As EventArgs) Handles txtOffsetZ.TextChanged

        If Not txtOffsetZ.Text = "" Then
            Call ParamUtils.SetLengthParamInShape(m_objShapeHW, "OffsetZ", Val(txtOffsetZ.Text.Replace(",", ".")), "")
            m_objShapeHW.page.update()
        End If

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub
End Class
