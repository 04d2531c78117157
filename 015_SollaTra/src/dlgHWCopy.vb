Imports interop.ValvaVik

''' <summary>
''' Copies the selected hardware assemblies (ArraySelectedHW) from their panel (SelectedPart) to
''' the panels checked in the list, which holds the other panels of SelectedAssembly.
''' </summary>
Public Class dlgHWCopy

    Private m_cHardware As Hardware
    Private m_cIZBaseApp As IZBaseApp
    Private m_objSelectedAssembly As Object
    Private m_objSelectedPart As Object
    Private m_cArraySelectedHW As ArrayList
    ''' <summary>
    ''' Kept in step with ListParts.Items, so the shape at index i here is the one shown at list row
    ''' i; btnOk_Click maps checked rows back to shapes through this.
    ''' </summary>
    Private m_cArrayParts As New ArrayList

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Public WriteOnly Property SollaTra() As Hardware
        Set(ByVal value As Hardware)
            m_cHardware = value
        End Set
    End Property

    Public WriteOnly Property ICBaseApp() As IZBaseApp
        Set(ByVal value As IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    Public WriteOnly Property SelectedAssembly() As Object
        Set(ByVal value As Object)
            m_objSelectedAssembly = value
        End Set
    End Property

    Public WriteOnly Property SelectedPart() As Object
        Set(ByVal value As Object)
            m_objSelectedPart = value
        End Set
    End Property

    Public WriteOnly Property ArraySelectedHW() As ArrayList
        Set(ByVal value As ArrayList)
            m_cArraySelectedHW = value
        End Set
    End Property

    Private Sub dlgHWCopy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ListParts.Items.Clear()
        ' The list and the shape array are cleared together so their indexes stay aligned.
        m_cArrayParts.Clear()
        If m_objSelectedAssembly IsNot Nothing Then
            AddPartsOfAssembly(m_objSelectedAssembly.ChildShapes)
        End If
    End Sub

    ''' <summary>
    ''' Lists every panel below the assembly except the one the hardware stands on; hardware
    ''' assemblies are not entered.
    ''' </summary>
    Private Sub AddPartsOfAssembly(ByVal pChildShapes As Object)
        For Each tShape As Object In pChildShapes
            If tShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                ' With no SelectedPart set, the OrElse skips the ID test and every compound shape
                ' is listed.
                If m_objSelectedPart Is Nothing OrElse tShape.InstanceShape.SystemID <> m_objSelectedPart.InstanceShape.SystemID Then
                    m_cArrayParts.Add(tShape)
                    ListParts.Items.Add(tShape.InstanceShape.Name)
                End If
            ElseIf tShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                ' m_cHardware must be set before Load reaches a group shape, or this call fails on
                ' Nothing. Hardware groups are skipped whole, while other groups are searched for
                ' nested panels.
                If Not m_cHardware.IsAssemblyHW(tShape.InstanceShape) Then
                    AddPartsOfAssembly(tShape.ChildShapes)
                End If
            End If
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim cArrSelected As New ArrayList
        ' CheckedIndices are list rows, turned into shapes through the parallel m_cArrayParts.
        For Each iIdx As Integer In ListParts.CheckedIndices
            cArrSelected.Add(m_cArrayParts(iIdx))
        Next
        ' With nothing checked no copy is made, yet the dialog still closes with OK. When no
        ' assembly was set the list stays empty, so this call, which reads the assembly, is never
        ' reached.
        If cArrSelected.Count > 0 Then
            m_cHardware.CopyHWToSelectedElements(cArrSelected, m_cArraySelectedHW, m_objSelectedAssembly.InstanceShape)
        End If
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, whether by OK, Cancel or the window's close box.
    ''' </summary>
    Private Sub dlgHWCopy_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The panels made transparent when the copy started are shown again.
        Try
            m_cHardware.setAllPartsInAssemblyTransparent(False)
            m_cHardware.Page.UpdateDisplay()
        Catch ex As Exception
        End Try
    End Sub

End Class
