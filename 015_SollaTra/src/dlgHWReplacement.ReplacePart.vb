' Replaces a placed HW part in a scene with another part file and opens preview dialogs for the
' parts listed in the dialog's tree. The replacement keeps the old part's position, rotation,
' anchor rotation and mirror flag. ReplacePart gets the new part in one of two ways: it copies an
' element already cached in m_cHardwareList under its file path, or it loads the file and caches
' the result. It then removes the old element, restores the saved placement on the new shape and
' writes identifying values into its variable component, using GetHWLibraryType for the type
' number. The HWConfig_n helpers walk numbered attribute sets from index 0 up to the first missing
' one. The preview handlers build the models folder, resolve the part's subfolder (searching the
' library when the expected file is absent) and hand the result to ShowHWPreview.
Imports System.Reflection
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports SollaTra.Utils
Imports GARDENIASafeLib.Jalsario
Imports System.IO

Partial Public Class dlgHWReplacement
    Inherits System.Windows.Forms.Form

#Region "Private Class"
    ''' <summary>
    ''' Holds one replacement: the new part's name, its file path, its library subfolder, and the
    ''' name without ".ics" of the file it replaces. ReplacePart, UpdateFileAttributeInHW and the
    ''' PreviewReplace branch read it, and that branch can overwrite HWFolder.
    ''' </summary>
    Private Class HWToReplace
        Private m_strHWName As String
        Private m_strHWFileName As String
        Private m_strHWDir As String
        Private m_strHWFileToReplace As String
        Public Sub New(ByVal strName As String, ByVal strFile As String, ByVal strFolder As String, ByVal strFileToReplace As String)
            m_strHWName = strName
            m_strHWFileName = strFile
            m_strHWDir = strFolder
            m_strHWFileToReplace = strFileToReplace
        End Sub

        Public Property HWName() As String
            Get
                Return m_strHWName
            End Get
            Set(ByVal value As String)
                m_strHWName = value
            End Set
        End Property

        Public Property HWFileName() As String
            Get
                Return m_strHWFileName
            End Get
            Set(ByVal value As String)
                m_strHWFileName = value
            End Set
        End Property
        Public Property HWFolder() As String
            Get
                Return m_strHWDir
            End Get
            Set(ByVal value As String)
                m_strHWDir = value
            End Set
        End Property

        Public Property HWFileToReplace() As String
            Get
                Return m_strHWFileToReplace
            End Get
            Set(ByVal value As String)
                m_strHWFileToReplace = value
            End Set
        End Property
    End Class

#End Region

#Region "Private Attributes"
#End Region

#Region "Private Function"
    ''' <summary>
    ''' Returns True only if every step, including the final page update, completes; any exception
    ''' returns False. Because the old element is removed midway, a failure after that point leaves
    ''' the old element already gone.
    ''' </summary>
    Private Function ReplacePart(ByVal objTShapeHW As Object, ByVal cHWToReplace As HWToReplace) As Boolean
        Dim bSuccess As Boolean = False
        Dim varHWTShape As Object
        Try
            bSuccess = False
            ' The active page is taken before the old element is removed, because it is needed
            ' later to turn the new element back into a shape and to refresh the page.
            varHWTShape = objTShapeHW.instanceshape.application.activepage
            Dim cIZElement As interop.ValvaVik.IZElement = XFormTShapeToIZElement(objTShapeHW)
            Dim cIZApp As interop.ValvaVik.IZBaseApp = cIZElement.Application
            CType(cIZApp, interop.ValvaVik.IZBaseAppSetups).SilentMode = True
            ' The new part is added to the same parent assembly that holds the old one.
            Dim cIZAssembly As interop.ValvaVik.IZAssembly = cIZElement.GetParent

            ' Position, rotation and anchor rotation are captured now, since the old element is
            ' removed before they are applied to the new shape.
            Dim x As Double
            Dim y As Double
            Dim z As Double
            GetShapePosition(objTShapeHW.instanceshape, x, y, z)
            Dim rotX As Double
            Dim rotY As Double
            Dim rotZ As Double
            Dim angle As Double
            GetShapeRotation(objTShapeHW.instanceshape, rotX, rotY, rotZ, angle)
            Dim ancX As Double
            Dim ancY As Double
            Dim ancZ As Double
            Dim ancAng As Double
            GetShapeAnchorRotation(objTShapeHW.instanceshape, ancX, ancY, ancZ, ancAng)

            ' The mirror flag lives in the first position component and is saved here for the same
            ' reason.
            Dim TriPos As Object = objTShapeHW.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

            Dim intMirror As Integer = TriPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).value

            Dim objShape As Object = Nothing

            ' m_cHardwareList keeps one element per file path as a template. For a path seen
            ' before, that element is copied once with a freshly constructed matrix, and only the
            ' first entry of the returned array is added, so the cached element stays where it is.
            If m_cHardwareList.ContainsKey(cHWToReplace.HWFileName) = True Then
                objShape = m_cHardwareList.Item(cHWToReplace.HWFileName)
                Dim shape As interop.ValvaVik.IZSceneElement = CType(objShape, interop.ValvaVik.IZSceneElement)
                Dim zMatrix As interop.ValvaVik.ZMathMatrix = New interop.ValvaVik.ZMathMatrix()
                Dim infoResult As Array = shape.CreateCopies(1, zMatrix)
                objShape = infoResult(0)
                cIZAssembly.AddChild(objShape)
            Else
                ' For a first-time path, the file is loaded into the assembly, and the loaded
                ' element itself becomes the cached template; its file attributes are also
                ' recorded through m_cHardware.
                objShape = cIZAssembly.AddChildFromExternalFile(cHWToReplace.HWFileName, False)
                m_cHardwareList.Add(cHWToReplace.HWFileName, objShape)
                m_cHardware.AddFileAttributes(cHWToReplace.HWFileName, objShape)
            End If

            ' The old element is removed only once the new element is in place. Everything after
            ' this works only on the new element.
            cIZElement.Remove()

            ' Wraps the new scene element as a shape on the saved page so its placement can be set
            ' through the shape calls.
            Dim instanceShape As Object = XformIZElementToTShape(varHWTShape, objShape)

            SetShapePosition(instanceShape.instanceshape, x, y, z)
            SetShapeRotation(instanceShape.instanceshape, rotX, rotY, rotZ, angle)
            SetShapeAnchorRotation(instanceShape.instanceshape, ancX, ancY, ancZ, ancAng)

            ' The position component is fetched again, this time from the new shape, before the
            ' saved mirror value is written into it.
            TriPos = instanceShape.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

            TriPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).value = intMirror
            instanceShape.instanceshape.name = cHWToReplace.HWName

            Dim triVar As Object = Nothing
            ' Reuses the first variable component if the shape has one and otherwise adds one, so
            ' the slot writes below have a target.
            If instanceShape.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                triVar = instanceShape.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
            Else
                triVar = instanceShape.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            End If

            Dim nType As Integer
            ' nType is 0 when the file has no readable type property, and that 0 is stored as is.
            nType = GetHWLibraryType(cHWToReplace.HWFileName)

            ' Name slots 1, 2, 7 and 8 and number slot 9 are filled. Slot 7 takes only the file
            ' name, so C:\Lib\Bolt.ics stores Bolt.ics, and slot 8 takes the library subfolder.
            triVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent"
            triVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = "2021"

            triVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = IO.Path.GetFileName(cHWToReplace.HWFileName)
            triVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 8).Value = cHWToReplace.HWFolder
            triVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value = nType

            bSuccess = True
            ' The page is refreshed only after all changes to the new shape are made.
            varHWTShape.update()
        Catch ex As System.Exception
            bSuccess = False
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Reads the "GARDENIAType" custom property from the file's document properties. Returns 0 if
    ''' the property is missing, is not numeric (Val gives 0), or if anything fails.
    ''' </summary>
    Public Function GetHWLibraryType(ByVal strFileName As String) As Integer
        Dim nResult As Integer = 0
        Dim objSummary As Object = Nothing
        Try
            Dim currentModulePath As String
            ' The interop assembly is loaded by path from the bin folder under the application
            ' folder, so a trailing backslash is ensured first; for example, C:\App becomes
            ' C:\App\bin\Interop.Dsofile.dll.
            currentModulePath = GetAppFolder()
            If Not currentModulePath.EndsWith("\") Then
                currentModulePath += "\"
            End If

            Dim myAssembly As Assembly
            myAssembly = Assembly.LoadFrom(currentModulePath + "bin\Interop.Dsofile.dll")

            ' The property reader is created by late binding from that assembly, so all its
            ' members are called through Object.
            objSummary = myAssembly.CreateInstance("DSOFile.OleDocumentPropertiesClass")
            objSummary.Open(strFileName, True, 2)
            For Each cPa In objSummary.CustomProperties
                ' Properties of Type 0 are skipped before the name is compared, and the first
                ' match ends the loop, so a later property with the same name is ignored.
                If cPa.Type <> 0 Then
                    If cPa.Name = "GARDENIAType" Then
                        Dim nType As Integer
                        ' Val reads leading digits, so "12abc" gives 12 and "abc" gives 0.
                        nType = Val(cPa.Value.ToString)
                        nResult = nType
                        Exit For
                    End If
                End If
            Next
            ' Close is called here on success and, in the Catch, whenever the reader was created;
            ' an error from that second close is swallowed.
            objSummary.Close()
            objSummary = Nothing
        Catch
            Try
                If Not (objSummary Is Nothing) Then objSummary.close()
            Catch
            End Try
        End Try
        Return nResult
    End Function

    ''' <summary>
    ''' Counts HWConfig_0, HWConfig_1, and so on, stopping at the first missing index. For example,
    ''' HWConfig_0 and HWConfig_2 give 1. Returns 0 when there is no "SollaTra" set.
    ''' </summary>
    Private Function GetNumberOfHWConfiguration(ByVal cIZelem As interop.ValvaVik.IZElement) As Integer  'HWConfig_x
        ' nIndex doubles as the count, because after the loop it equals the first missing index.
        Dim nIndex As Integer = 0
        Try
            If Not cIZelem Is Nothing Then
                Dim cIZAttrMgr As interop.ValvaVik.IZAttributeMgr = cIZelem.AttributeMgr
                Dim cIZAttrSet As interop.ValvaVik.IZAttributeSet = cIZAttrMgr.GetAttributeSet("SollaTra")

                If Not cIZAttrSet Is Nothing Then
                    Do
                        cIZAttrSet = Nothing
                        cIZAttrSet = cIZAttrMgr.GetAttributeSet("HWConfig_" & nIndex)
                        If Not cIZAttrSet Is Nothing Then
                            nIndex += 1
                        Else
                            Exit Do
                        End If
                    Loop
                End If
            End If
        Catch
        End Try
        ' An exception anywhere returns the count reached so far.
        Return nIndex
    End Function

    ''' <summary>
    ''' Points every HWConfig_n whose FileName equals the old name plus ".ics" to the new file, name
    ''' and folder. Returns True whenever the "SollaTra" set exists, even if nothing matched.
    ''' </summary>
    Private Function UpdateFileAttributeInHW(ByVal cIZelem As interop.ValvaVik.IZElement, ByVal cHWToReplace As HWToReplace) As Boolean
        Dim bresult As Boolean = False
        Dim nIndex As Integer
        Try
            If Not cIZelem Is Nothing Then

                Dim cIZAttrMgr As interop.ValvaVik.IZAttributeMgr = cIZelem.AttributeMgr
                Dim cIZAttrSet As interop.ValvaVik.IZAttributeSet = cIZAttrMgr.GetAttributeSet("SollaTra")

                If Not cIZAttrSet Is Nothing Then
                    nIndex = 0
                    Do
                        cIZAttrSet = Nothing
                        cIZAttrSet = cIZAttrMgr.GetAttributeSet("HWConfig_" & nIndex)
                        If Not cIZAttrSet Is Nothing Then
                            Dim stringFileName As String = CType(GetAttributeValue(cIZAttrSet, "FileName"), String)
                            ' The stored FileName carries the extension while HWFileToReplace does
                            ' not, so ".ics" is appended before comparing; for example,
                            ' HWFileToReplace "Hinge" matches a stored "Hinge.ics".
                            If stringFileName = cHWToReplace.HWFileToReplace & ".ics" Then 'è un file ics!
                                ' FileName receives only the file name part of HWFileName, the
                                ' same form that was compared above, while LibDirName takes the
                                ' subfolder.
                                cIZAttrSet.Add("FileName", Path.GetFileName(cHWToReplace.HWFileName), False)
                                cIZAttrSet.Add("CompName", cHWToReplace.HWName, False)
                                cIZAttrSet.Add("LibDirName", cHWToReplace.HWFolder, False)
                            End If
                            ' The index advances whether or not the set matched, so every
                            ' consecutive HWConfig_n is checked and more than one can be updated.
                            nIndex += 1
                        Else
                            Exit Do
                        End If
                    Loop
                    bresult = True
                End If

            End If
        Catch
        End Try
        ' An exception during the walk returns False even if some sets were already updated,
        ' because bresult is set only after the loop ends.
        Return bresult
    End Function

    ''' <summary>
    ''' Returns the attribute's value, or Nothing when the set has no attribute of that name or Item
    ''' throws. In UpdateFileAttributeInHW, Nothing becomes a Nothing string, which matches no name
    ''' ending in ".ics".
    ''' </summary>
    Private Function GetAttributeValue(ByVal cIZAttrSet As interop.ValvaVik.IZAttributeSet, ByVal strAttrName As String) As Object

        Dim objResult As Object = Nothing
        Try
            Dim cIZAttr As interop.ValvaVik.IZAttribute = cIZAttrSet.Item(strAttrName)
            If Not cIZAttr Is Nothing Then
                objResult = cIZAttr.AttributeValue
                Return objResult
            End If
        Catch
        End Try
        Return objResult
    End Function
#End Region

#Region "Preview button management"
    ''' <summary>
    ''' The button's Tag holds the tree cell the button was shown for. The cell key selects the part
    ''' to preview: for PreviewSource, the part named in the Element cell; for PreviewReplace, the
    ''' HWToReplace stored in the NewElement cell's Tag.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Dim strObjPathModels As String = GetLibraryFolder()
        If Not strObjPathModels.EndsWith("\") Then
            strObjPathModels += "\"
        End If
        ' Models are expected at <library>\Hardware\Models\<subfolder>\<name>.ics.
        strObjPathModels += "Hardware\Models\"

        Dim cCell As UltraTreeNodeCell = CType(btnPreview.Tag, UltraTreeNodeCell)

        If cCell.Key = "PreviewSource" Then
            Dim cNode As UltraTreeNode = cCell.Node
            Dim strNewFile As String = cNode.Cells("Element").Value
            Dim strSrcDir As String = cNode.Cells("Element").Tag
            ' If the file is not in the recorded subfolder, the library is searched by file name
            ' and the subfolder is recomputed by removing the models prefix from the found
            ' directory. For example, a hit in C:\Lib\Hardware\Models\Hinges\Small gives
            ' Hinges\Small. No hit ends the handler without a preview.
            If Not My.Computer.FileSystem.FileExists(strObjPathModels & strSrcDir & "\" & strNewFile & ".ics") Then
                Dim strResult As String = m_cHardware.SearchFileInHWLibrary(strObjPathModels, strNewFile & ".ics")
                If strResult <> "" Then
                    strSrcDir = IO.Path.GetDirectoryName(strResult).Replace(strObjPathModels.Replace("\", IO.Path.DirectorySeparatorChar), "")
                Else
                    Return
                End If
            End If
            ' The existence check is repeated, so the preview opens only for a file found either
            ' in place or by the search.
            If My.Computer.FileSystem.FileExists(strObjPathModels & strSrcDir & "\" & strNewFile & ".ics") Then
                Cursor.Current = Cursors.WaitCursor
                ShowHWPreview(strSrcDir, strNewFile & ".ics")
                Cursor.Current = Cursors.Default
            End If
        End If

        If cCell.Key = "PreviewReplace" Then
            Dim cNode As UltraTreeNode = cCell.Node
            Dim cHWToReplace As HWToReplace = cNode.Cells("NewElement").Tag

            If Not cHWToReplace Is Nothing Then
                ' This branch looks for HWName plus ".ics". A search hit is written back into
                ' HWFolder, so the object stored in the node is changed, not just a local copy.
                If Not My.Computer.FileSystem.FileExists(strObjPathModels & cHWToReplace.HWFolder & "\" & cHWToReplace.HWName & ".ics") Then
                    Dim strResult As String = m_cHardware.SearchFileInHWLibrary(strObjPathModels, cHWToReplace.HWName & ".ics")
                    If strResult <> "" Then
                        cHWToReplace.HWFolder = IO.Path.GetDirectoryName(strResult).Replace(strObjPathModels.Replace("\", IO.Path.DirectorySeparatorChar), "")
                    Else
                        Return
                    End If
                End If

                If My.Computer.FileSystem.FileExists(strObjPathModels & cHWToReplace.HWFolder & "\" & cHWToReplace.HWName & ".ics") Then
                    Cursor.Current = Cursors.WaitCursor
                    ShowHWPreview(cHWToReplace.HWFolder, cHWToReplace.HWName & ".ics")
                    Cursor.Current = Cursors.Default
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the same source lookup as the PreviewSource branch of btnPreview_Click, driven by the
    ''' cell in btnPreviewType.Tag; any other cell key does nothing.
    ''' </summary>
    Private Sub btnPreviewType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreviewType.Click
        Dim strObjPathModels As String = GetLibraryFolder()
        If Not strObjPathModels.EndsWith("\") Then
            strObjPathModels += "\"
        End If
        strObjPathModels += "Hardware\Models\"

        Dim cCell As UltraTreeNodeCell = CType(btnPreviewType.Tag, UltraTreeNodeCell)

        If cCell.Key = "PreviewSource" Then
            Dim cNode As UltraTreeNode = cCell.Node
            Dim strNewFile As String = cNode.Cells("Element").Value
            Dim strSrcDir As String = cNode.Cells("Element").Tag
            If Not My.Computer.FileSystem.FileExists(strObjPathModels & strSrcDir & "\" & strNewFile & ".ics") Then
                Dim strResult As String = m_cHardware.SearchFileInHWLibrary(strObjPathModels, strNewFile & ".ics")
                If strResult <> "" Then
                    strSrcDir = IO.Path.GetDirectoryName(strResult).Replace(strObjPathModels.Replace("\", IO.Path.DirectorySeparatorChar), "")
                Else
                    Return
                End If
            End If
            If My.Computer.FileSystem.FileExists(strObjPathModels & strSrcDir & "\" & strNewFile & ".ics") Then
                Cursor.Current = Cursors.WaitCursor
                ShowHWPreview(strSrcDir, strNewFile & ".ics")
                Cursor.Current = Cursors.Default
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same source lookup again, driven by the cell in btnPreviewReload.Tag; any other cell key
    ''' does nothing.
    ''' </summary>
    Private Sub btnPreviewTypeReload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreviewReload.Click
        Dim strObjPathModels As String = GetLibraryFolder()
        If Not strObjPathModels.EndsWith("\") Then
            strObjPathModels += "\"
        End If
        strObjPathModels += "Hardware\Models\"

        Dim cCell As UltraTreeNodeCell = CType(btnPreviewReload.Tag, UltraTreeNodeCell)

        If cCell.Key = "PreviewSource" Then
            Dim cNode As UltraTreeNode = cCell.Node
            Dim strNewFile As String = cNode.Cells("Element").Value
            Dim strSrcDir As String = cNode.Cells("Element").Tag
            If Not My.Computer.FileSystem.FileExists(strObjPathModels & strSrcDir & "\" & strNewFile & ".ics") Then
                Dim strResult As String = m_cHardware.SearchFileInHWLibrary(strObjPathModels, strNewFile & ".ics")
                If strResult <> "" Then
                    strSrcDir = IO.Path.GetDirectoryName(strResult).Replace(strObjPathModels.Replace("\", IO.Path.DirectorySeparatorChar), "")
                Else
                    Return
                End If
            End If
            If My.Computer.FileSystem.FileExists(strObjPathModels & strSrcDir & "\" & strNewFile & ".ics") Then
                Cursor.Current = Cursors.WaitCursor
                ShowHWPreview(strSrcDir, strNewFile & ".ics")
                Cursor.Current = Cursors.Default
            End If
        End If

    End Sub
#End Region

    ''' <summary>Shows strFile of the models folder strDir in the modal preview dialog.</summary>
    Private Sub ShowHWPreview(ByVal strDir As String, ByVal strFile As String)
        ' Using disposes the dialog once the modal ShowDialog returns; the preview shares
        ' m_cIZBaseApp with this dialog.
        Using dialog As New dlgHWPreview()
            dialog.ICBaseApp = m_cIZBaseApp
            dialog.SelectedHWDir = strDir
            dialog.SelectedHW = strFile
            dialog.ShowDialog()
        End Using
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, e As EventArgs) Handles btnInfo.Click
        Dim clicInfo As JalsarioMain.JalsarioLic
        clicInfo = New JalsarioMain.JalsarioLic
        clicInfo.showInformations(GetAppFolder() + "\JalsarioEng.lic", My.Application.Info.Title, _
                                  CStr(My.Application.Info.Version.Major) + "." + CStr(My.Application.Info.Version.Minor) + "." + CStr(My.Application.Info.Version.Revision))
        clicInfo = Nothing              'azzero variabile per liberare memoria temporanea
    End Sub
End Class
