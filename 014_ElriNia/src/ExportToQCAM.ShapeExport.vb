Option Strict Off
Option Explicit On

Imports System.IO
Imports interop.ValvaVik

Partial Public Class ExportToQCAM

    ' The scene's image folder, ending with "" like m_strExportFolder: the images sit beside the
    ' INI files' structure, in the folder the erase option clears.
    Private m_strExportImageFolder As String

    ''' <summary>
    ''' Writes everything between the ExportVersion line and the end marker for the current part:
    ''' the body, top face and transformation matrix are set first, then the panel, generic,
    ''' curved or plain part block, then the hole series, multi slots and extrusions of the part.
    ''' True when the part block was written.
    ''' </summary>
    Private Function ExportPanelData(ByVal cStreamWriter As StreamWriter) As Boolean
        Dim objIZPart As IZPart
        Dim objShape As Object = m_objTShapePart.instanceshape

        ' The library path (ExportPart(IZElement, ...)) gets no application and stroke factor from
        ' the drag-drop start.
        If m_cIZBaseApp Is Nothing Then
            m_cIZBaseApp = m_cIZElement.Application
        End If
        If m_iStrokeFactorBSplines <= 0 Then
            m_iStrokeFactorBSplines = Utils.GetBsplineStrokeFactor
        End If

        objIZPart = m_cIZElement

        'Get the part body
        Try
            m_cIZBody = objIZPart.GetBody(True)
        Catch enExc As Exception
            Return False
        End Try

        'Find the Id of the panel top Face
        m_lIDFace = GetIdOfTopFace()
        If m_lIDFace <= 0 Then
            Return False
        End If

        m_cMtrx = GetTransformationMatrix(m_cIZElement)

        If Utils.IsShapeAPanel(objShape) Then
            Dim cPanel As New GARDENIAPannello.Pannello(m_cIZElement, objShape)
            cPanel.GetCoverBordersInfo()
            ExportPanelDataInformations(cPanel, cStreamWriter)
        ElseIf Utils.IsShapeAGenericPanel(objShape) Then
            Dim cPanel As New GARDENIAPannello.Generic(m_cIZElement, objShape)
            cPanel.GetCoverBordersInfo()
            ExportGenericPanelDataInformations(cPanel, cStreamWriter)
        ElseIf Utils.IsShapeACurvedPanel(objShape) Then
            Dim cPanel As New GARDENIAPannello.Curved(m_cIZElement, objShape)
            ExportCurvedPanelDataInformations(cPanel, cStreamWriter)
        Else
            ExportPartInformations(m_cIZElement, cStreamWriter)
        End If

        'Lavorazioni
        ExportMultiHoles(cStreamWriter)
        ExportMultiSlot(cStreamWriter)
        ExportGenericHoles(cStreamWriter)

        Return True
    End Function

    ''' <summary>
    ''' Writes the sketch profile of a feature shape: its curves in part coordinates.
    ''' </summary>
    Private Function ExportProfile(ByVal objShape As Object, ByVal objProfile As Object, ByVal cStreamWriter As StreamWriter, ByVal bMultiSlot As Boolean) As Boolean
        Dim cIZElement As IZElement = Utils.XformShapeToIZElement(objShape)
        Return ExportPart2DProfile(cIZElement, cStreamWriter)
    End Function

    ''' <summary>
    ''' Exports one selected tree shape into the scene's folder: a part on its own, or every part
    ''' of a group (walking its sub-groups as the dialog's tree does).
    ''' </summary>
    Private Sub StarExportTShape(ByVal objTShape As Object)
        Dim strSceneName As String = IO.Path.GetFileNameWithoutExtension(m_cIZBaseApp.ActiveDoc.Name)
        strSceneName = strSceneName.Replace("*", "")

        m_strExportFolder = Utils.GetQCAMExportFolder & "\" & strSceneName & "\"
        m_strExportImageFolder = Utils.GetQCAMExportImageFolder & "\" & strSceneName & "\"
        m_strAssImageFile = ""

        If objTShape.instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then
            ExportAssemblyImage(objTShape)
            ExportTShapeParts(objTShape)
        Else
            ExportPart(objTShape)
        End If
    End Sub

    Private Sub ExportTShapeParts(ByVal objTShapeParent As Object)
        For i As Integer = 1 To CInt(objTShapeParent.childshapes.count)
            Dim objChild As Object = objTShapeParent.childshapes.item(i)
            If Not Utils.IsElementOrParentSuppressed(objChild) Then
                If objChild.instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then
                    If Not Utils.IsAssemblyHW(objChild.instanceshape) And Not Utils.IsPROActiveElement(objChild.instanceshape) Then
                        ' The parts after a sub-cabinet name their own cabinet's image again.
                        Dim strAssImageFile As String = m_strAssImageFile
                        If Utils.IsAssemblyCabinet(objChild.instanceshape) Then
                            ExportAssemblyImage(objChild)
                        End If
                        ExportTShapeParts(objChild)
                        m_strAssImageFile = strAssImageFile
                    End If
                ElseIf objChild.instanceshape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    If Not Utils.IsArchitecturalPart(objChild.instanceshape) And Not Utils.IsOKEDRAFTFeaturesElement(objChild.instanceshape) Then
                        ExportPart(objChild)
                    End If
                End If
            End If
            ' A closed progress dialog cancels the export.
            If m_cProgressBar.IsDisposed Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The image of an assembly goes to the scene's image folder; the parts below it name it in
    ''' PathImmagine.
    ''' </summary>
    Private Sub ExportAssemblyImage(ByVal objTShapeAss As Object)
        If Not Utils.IsOKToExportImageFile Then
            Exit Sub
        End If
        If Not My.Computer.FileSystem.DirectoryExists(m_strExportImageFolder) Then
            My.Computer.FileSystem.CreateDirectory(m_strExportImageFolder)
        End If
        Dim strName As String = objTShapeAss.instanceshape.name
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars
            strName = strName.Replace(c, "")
        Next
        m_strAssImageFile = m_strExportImageFolder & strName & ".jpg"
        Utils.ExportISOImage(m_cIZBaseApp, m_objICPage, m_strAssImageFile)
    End Sub

    ''' <summary>
    ''' Suppresses (or unsuppresses) every top-level child of the scene, then updates the page.
    ''' </summary>
    Private Sub SuppressMainAssemblies(ByVal bState As Boolean)
        Dim objObj As Object
        Dim i As Integer

        For i = 1 To m_objICPage.shape.childshapes.count
            objObj = m_objICPage.shape.childshapes(i)
            objObj.instanceshape.suppressed = bState
        Next
        m_objICPage.update()
    End Sub

    ''' <summary>
    ''' Before the export, updates the hardware and the holes of the selected shapes, as the
    ''' dialog's options ask.
    ''' </summary>
    Public Sub UpdateFeatures()
        Dim bUpdateHW As Boolean = Utils.IsOKToUpdateHWBefore
        Dim bUpdateHoles As Boolean = Utils.IsOKToUpdateHolesBefore
        If Not bUpdateHW And Not bUpdateHoles Then
            Exit Sub
        End If

        Dim objSelection As Object = m_objICPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape)
        For i As Integer = 1 To CInt(objSelection.Count)
            Dim objTShape As Object = objSelection.Item(i)
            If bUpdateHW Then
                Dim cHardware As New SollaTra.Hardware
                cHardware.StartElaborateHWOnTShape(objTShape, True)
            End If
            If bUpdateHoles Then
                Dim cDrill As New GARDENIADrill.Drill
                cDrill.StartDrillElaborationToTShape(objTShape)
            End If
        Next
        m_objICPage.update()
    End Sub

End Class
