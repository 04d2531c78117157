' Shows hardware as a tree and mirrors the tree selection into the active scene through the
' ListHWOnPanel object, which must be assigned before the form loads. On load the dialog restores
' its last saved position, pulls it back over the application frame if it lies outside, then asks
' ListHWOnPanel to fill the tree. Each node's Tag carries one numeric ID or several IDs separated
' by semicolons. Closing saves the position and hands keyboard focus back to the frame window.
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports interop.ValvaVik

Public Class dlgListHWOnPanel

    ' Declara la funzione API SetFocus
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    Private m_cListHWOnPanel As ListHWOnPanel

    'METHODS

    Public Sub New()

        ' Dichiarazione necessaria alla finestra di dialogo per caricare
        ' le risorse nella lingua corrente.
        Utils.setActiveLanguage()

        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ' Setta il riferimento all'oggetto ListHWOnPanel
    Public WriteOnly Property ListHWOnPanel() As ListHWOnPanel
        Set(value As ListHWOnPanel)
            m_cListHWOnPanel = value
        End Set
    End Property

    ''' <summary>
    ''' Only the dialog's top-left corner is tested against the frame rectangle. For example, with
    ''' frame left 100 and right 1100, width 400 and a stored Left of 1500, Left becomes 600 - 200 =
    ''' 400. Any exception leaves the position as loaded.
    ''' </summary>
    Private Sub SetDialogPosition()
        Dim lngTop As Integer
        Dim lngLeft As Integer
        Dim lngBottom As Integer
        Dim lngRight As Integer
        Dim lngF8Left As Integer
        Dim lngF8Top As Integer

        Try
            With m_cListHWOnPanel.IZBaseApp.Frame
                ' Cattura la posizione del frame.
                .GetWindowRect(lngLeft, lngTop, lngRight, lngBottom)

                lngF8Left = Me.Left
                lngF8Top = Me.Top

                ' Controllo orizzontale
                If lngF8Left < lngLeft Or lngF8Left > lngRight Then lngF8Left = (lngLeft + lngRight) / 2 - Me.Width / 2
                ' Controllo verticale
                If lngF8Top > lngBottom Or lngF8Top < lngTop Then lngF8Top = (lngBottom + lngTop) / 2 - Me.Height / 2

                Me.Left = lngF8Left
                Me.Top = lngF8Top
            End With
        Catch ex As Exception

        End Try

    End Sub

    Private Sub dlgListHWOnPanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Imposta la proporzione delle immagini
        HighDpiHelper.AdjustControlImagesDpiScale(Me)

        ' Setta le dimensioni della finestra
        Me.Top = Val(GetSetting(AppName:="JalsarioEng-HWAction", Section:="Dialog", Key:="Top", Default:=Me.Top))
        Me.Left = Val(GetSetting(AppName:="JalsarioEng-HWAction", Section:="Dialog", Key:="Left", Default:=Me.Left))

        ' Imposta la posizione della finestra
        SetDialogPosition()

        ' Crea i nodi nella TreeView
        m_cListHWOnPanel.PopulateHWTreeView(TreeHW)
    End Sub

    ''' <summary>
    ''' The position is saved before the focus call, so a failure there cannot lose it.
    ''' </summary>
    Private Sub dlgListHWOnPane_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim lngIronCADHWND As Integer

        '  Salva le dimensioni della finestra
        SaveSetting(AppName:="JalsarioEng-HWAction", Section:="Dialog", Key:="Top", Setting:=Me.Top)
        SaveSetting(AppName:="JalsarioEng-HWAction", Section:="Dialog", Key:="Left", Setting:=Me.Left)

        ' Riprende il focus su IronCAD
        Try
            lngIronCADHWND = m_cListHWOnPanel.IZBaseApp.Frame.HWND

            apiSetFocus(lngIronCADHWND)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The scene selection is cleared first, so the new tree selection replaces it rather than
    ''' adding to it.
    ''' </summary>
    Private Sub TreeHW_AfterSelect(sender As Object, e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeHW.AfterSelect

        Call m_cListHWOnPanel.ClearSelection()

        Dim cSceneDoc As IZSceneDoc

        For k As Integer = 0 To e.NewSelections.Count - 1
            Dim objSelectedNode As Infragistics.Win.UltraWinTree.UltraTreeNode = e.NewSelections(k)

            If Not objSelectedNode.Tag Is Nothing Then
                Dim arrStr() As String
                Dim arrConnectorUID As String = CType(objSelectedNode.Tag, String)
                If arrConnectorUID.Contains(";") Then
                    arrStr = arrConnectorUID.Split(";")
                    For i As Integer = 0 To arrStr.Length - 1
                        ' Val(...) > 0 skips empty or non-numeric pieces, so a tag such as "12;;7"
                        ' selects only 12 and 7.
                        If Val(arrStr(i)) > 0 Then
                            m_cListHWOnPanel.SelectElement(Val(arrStr(i)))
                        End If
                    Next
                Else
                    If Val(arrConnectorUID) > 0 Then
                        m_cListHWOnPanel.SelectElement(Val(arrConnectorUID))
                    End If
                End If
            End If
        Next

        ' Aggiorna la selezione
        cSceneDoc = m_cListHWOnPanel.IZBaseApp.ActiveDoc
        ' A single redraw after the loop shows every selected element at once.
        cSceneDoc.Redraw()

    End Sub

    ''' <summary>
    ''' SetSelection rebuilds the selection from every selected tree node just before the call. This
    ''' handler passes True and the unsuppress handler passes False.
    ''' </summary>
    Private Sub btnSuppress_Click(sender As Object, e As EventArgs) Handles btnSuppress.Click

        Call SetSelection()
        Call m_cListHWOnPanel.SuppressSelection(True)
    End Sub

    Private Sub btnUnSuppress_Click(sender As Object, e As EventArgs) Handles btnUnSuppress.Click
        Call SetSelection()
        Call m_cListHWOnPanel.SuppressSelection(False)

    End Sub

    ''' <summary>
    ''' Follows the same tag parsing as TreeHW_AfterSelect, but reads all of TreeHW.SelectedNodes
    ''' rather than only the event's new selections. With no selected nodes the selection is still
    ''' cleared, but no redraw happens.
    ''' </summary>
    Private Sub SetSelection()

        Dim cSceneDoc As IZSceneDoc

        Call m_cListHWOnPanel.ClearSelection()

        If Not TreeHW.SelectedNodes Is Nothing Then
            If TreeHW.SelectedNodes.Count > 0 Then
                For l As Integer = 0 To TreeHW.SelectedNodes.Count - 1
                    Dim objSelectedNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeHW.SelectedNodes(l)

                    If Not objSelectedNode.Tag Is Nothing Then
                        Dim arrStr() As String
                        Dim arrConnectorUID As String = CType(objSelectedNode.Tag, String)
                        If arrConnectorUID.Contains(";") Then
                            arrStr = arrConnectorUID.Split(";")
                            For i As Integer = 0 To arrStr.Length - 1
                                If Val(arrStr(i)) > 0 Then
                                    m_cListHWOnPanel.SelectElement(Val(arrStr(i)))
                                End If
                            Next
                        Else
                            If Val(arrConnectorUID) > 0 Then
                                m_cListHWOnPanel.SelectElement(Val(arrConnectorUID))
                            End If
                        End If
                    End If
                Next

                ' Aggiorna la selezione
                cSceneDoc = m_cListHWOnPanel.IZBaseApp.ActiveDoc
                cSceneDoc.Redraw()
            End If
        End If

    End Sub
End Class
