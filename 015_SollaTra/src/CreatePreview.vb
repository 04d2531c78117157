' Builds .obj preview meshes for the .ics models in the hardware library by driving the host
' application's scene document. UpdateAllPreviewShapes shows a progress dialog and walks every
' category folder under Models recursively. For each model that has no preview, or a preview older
' than the model, it calls CreatePreviewShape. CreatePreviewShape imports the model, resets its
' position, and writes two OBJ files beside it: a general one with materials and a drill-only one
' without. Each export goes through a file in the temp folder with a GUID name, which is then
' copied to the target and, for the material variant, patched so its mtllib line names the renamed
' .mtl.
Imports interop

Public Class CreatePreview

    ''' <summary>
    ''' The progress dialog is shared with the per-file updates. It is only set while
    ''' UpdateAllPreviewShapes runs, so UpdatePreviewFilesInFolder must only be reached from there.
    ''' </summary>
    Private m_cDlgUpdateInfo As SollaTra.dlgUpdateInfo

    ''' <summary>
    ''' cIZDoc must also implement IZSceneDoc, or the CType below throws. The Finally block closes
    ''' the dialog and restores the cursor even if listing the Models folder throws.
    ''' </summary>
    Public Sub UpdateAllPreviewShapes(ByVal cIZDoc As ValvaVik.IZDoc)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Library Folder
        Dim strLibraryFolder As String = Utils.GetLibraryFolder
        If Not strLibraryFolder.EndsWith("\") Then
            strLibraryFolder += "\"
        End If

        'Models Folder
        Dim strModelsFolder As String = strLibraryFolder & "Hardware\Models\"

        Dim cIZSceneDoc As ValvaVik.IZSceneDoc = CType(cIZDoc, ValvaVik.IZSceneDoc)

        'Apre la finestra
        Dim iHWNDicadhost As Integer = cIZSceneDoc.WindowMgr.ActiveWindow.HWND
        ' The host's active window handle is passed as owner to Show, so the dialog is parented to
        ' that window.
        Dim CWin32Parent As New Win32HWNDWrapper(iHWNDicadhost)
        m_cDlgUpdateInfo = New SollaTra.dlgUpdateInfo
        m_cDlgUpdateInfo.ICBaseApp = cIZSceneDoc.WindowMgr.Application
        m_cDlgUpdateInfo.Show(CWin32Parent)
        ' Refresh paints the dialog now, because the work that follows runs on this same thread.
        m_cDlgUpdateInfo.Refresh()

        Try
        'Directory
        Dim myDirInfo As New IO.DirectoryInfo(strModelsFolder)

        'Get Directories
        Dim cDirectories() As IO.DirectoryInfo = myDirInfo.GetDirectories()

        Dim cDirInfo As IO.DirectoryInfo
        ' Only subfolders of Models are visited, so .ics files at the Models root get no preview.
        ' Each category's failure is caught so the other categories still run.
        For Each cDirInfo In cDirectories
            Try
                UpdatePreviewFilesInFolder(cIZDoc, cDirInfo)
            Catch ex As Exception
            End Try
        Next

        Finally
        m_cDlgUpdateInfo.Close()
        m_cDlgUpdateInfo.Dispose()
        m_cDlgUpdateInfo = Nothing

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Handles this folder's .ics files, then recurses into every subfolder, so the whole category
    ''' tree is covered.
    ''' </summary>
    Private Sub UpdatePreviewFilesInFolder(ByVal cIZDoc As ValvaVik.IZDoc, ByVal cDirectory As IO.DirectoryInfo)

        'Get Files
        Dim cFiles() As IO.FileInfo = cDirectory.GetFiles("*.ics")

        If Not cFiles Is Nothing Then

            Dim cFileInfo As IO.FileInfo
            For i As Integer = 0 To cFiles.Length - 1
                cFileInfo = cFiles(i)
                Try

                    'Creating preview filename (the file obj) to check if exist and import time
                    Dim strFileName As String = System.IO.Path.GetFileNameWithoutExtension(cFileInfo.FullName)
                    ' This name must match the one CreatePreviewShape writes. Dots in the base
                    ' name become underscores, so Bolt.M8.ics maps to Bolt_M8.obj, and any
                    ' question mark also becomes an underscore.
                    strFileName = strFileName.Replace(".", "_")
                    Dim strPreviewFileName As String = strFileName & ".obj"
                    Dim strPreviewUpper As String = strPreviewFileName
                    strPreviewUpper = strPreviewUpper.Replace("?", "_")

                    If IO.File.Exists(cFileInfo.DirectoryName & "\" & strPreviewUpper) Then

                        'Preview found
                        'Check if preview has been created before the last modified date of model file
                        Dim cPreviewFileInfo As New IO.FileInfo((cFileInfo.DirectoryName & "\" & strPreviewUpper))
                        Dim dPreviewCreated As Date = cPreviewFileInfo.LastWriteTimeUtc
                        ' CompareTo is positive only when the model was written after the preview.
                        ' Equal timestamps count as up to date, so no rebuild is done for them.
                        If cFileInfo.LastWriteTimeUtc.CompareTo(dPreviewCreated) > 0 Then
                            'The .ics file has been modified after the creation of the file .obj
                            '...recreate preview!
                            Try
                                ' The label and dialog are repainted by hand for each file, since
                                ' this batch runs on the same thread as the dialog.
                                m_cDlgUpdateInfo.lblFile.Text = cFileInfo.FullName
                                m_cDlgUpdateInfo.lblFile.Refresh()
                                m_cDlgUpdateInfo.Refresh()
                                ' Passing True for bOverwrite makes CreatePreviewShape rewrite
                                ' both OBJ variants even when they already exist.
                                CreatePreviewShape(cIZDoc, cFileInfo.FullName, True)
                            Catch ex As Exception
                                'Chiusura forzata del form SollaTra dentro il metodo CreatePreviewShape
                                'Non trattata causa eccezione ObjectDisposed
                            End Try
                        End If
                    Else
                        'Preview not found
                        '...recreate preview!
                        Try
                            m_cDlgUpdateInfo.lblFile.Text = cFileInfo.FullName
                            m_cDlgUpdateInfo.lblFile.Refresh()
                            m_cDlgUpdateInfo.Refresh()
                            CreatePreviewShape(cIZDoc, cFileInfo.FullName, True)
                        Catch ex As Exception
                            'Chiusura forzata del form SollaTra dentro il metodo CreatePreviewShape
                            'Non trattata causa eccezione ObjectDisposed
                        End Try
                    End If
                Catch ex As Exception
                End Try
            Next
        End If

        'Get Directories
        Dim cDirectories() As IO.DirectoryInfo = cDirectory.GetDirectories()

        Dim cDirInfo As IO.DirectoryInfo
        For Each cDirInfo In cDirectories
            ' These recursive calls are not wrapped, so a failure while listing a deeper subfolder
            ' ends the walk of its whole top-level category at the caller's Catch.
            UpdatePreviewFilesInFolder(cIZDoc, cDirInfo)
        Next

    End Sub

    ''' <summary>
    ''' Imports strFile into the scene, exports the previews, then closes the model's document and
    ''' empties the scene so the next import starts clean. A Nothing document or an import that
    ''' returns Nothing does nothing. With bOverwrite False, an existing preview of either kind is
    ''' kept.
    ''' </summary>
    Public Sub CreatePreviewShape(ByRef cIZDoc As ValvaVik.IZDoc, ByVal strFile As String, ByVal bOverwrite As Boolean)

        If Not cIZDoc Is Nothing Then

            Dim cIZSceneDoc As ValvaVik.IZSceneDoc = CType(cIZDoc, ValvaVik.IZSceneDoc)

            Dim cIZElement As ValvaVik.IZElement = cIZSceneDoc.ImportModel(strFile, False)

            If Not cIZElement Is Nothing Then

                'Unsuppress children
                UnsuppressChildren(cIZElement)

                'Change to model coordinate
                Dim cIZSceneElement As ValvaVik.IZSceneElement = CType(cIZElement, ValvaVik.IZSceneElement)
                Dim cIZMathUtility As ValvaVik.IZMathUtility = CType(cIZElement.Application, ValvaVik.IZMathUtility)
                ' This array holds the sixteen entries of a 4x4 matrix. It is set to the
                ' identity.
                Dim dMatrix() As Double = {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
                Dim cIZMathMatrix As ValvaVik.IZMathMatrix = cIZMathUtility.CreateMathMatrix(dMatrix)
                ' The identity transform places the element at the origin with no rotation, so the
                ' export uses the model's own coordinates.
                cIZSceneElement.SetPositionTransform(cIZMathMatrix)
                cIZSceneDoc.Update()

                'Preview directory
                Dim strDirectory As String = System.IO.Path.GetDirectoryName(strFile)

                'Top element
                Dim cIZTopElement As ValvaVik.IZElement = cIZSceneDoc.GetTopElement

                Dim bImportFile As Boolean

                'File generico Obj
                bImportFile = True
                Dim strFileNameWithoutExt As String = System.IO.Path.GetFileNameWithoutExtension(strFile)
                strFileNameWithoutExt = strFileNameWithoutExt.Replace(".", "_")
                Dim strObjFileName As String = strFileNameWithoutExt & ".obj"
                ' The existence check uses the path with question marks replaced, which matches
                ' the path written below and the check in UpdatePreviewFilesInFolder.
                If System.IO.File.Exists((strDirectory & "\" & strObjFileName).Replace("?", "_")) Then
                    'File exist
                    If Not bOverwrite Then
                        bImportFile = False
                    End If
                End If
                If bImportFile Then
                    Dim strPreviewObjFile As String = strDirectory & "\" & strObjFileName
                    strPreviewObjFile = strPreviewObjFile.Replace("?", "_")
                    ExportOBJElement(cIZElement, strPreviewObjFile, True)
                End If

                'File Obj per HWDrill
                bImportFile = True
                ' The drill variant gets an _HWD suffix, for example Bolt_M8_HWD.obj. Unlike the
                ' general preview, this path has no question-mark replacement.
                Dim strHWDrillObjFile As String = strDirectory & "\" & strFileNameWithoutExt & "_HWD.obj"
                If System.IO.File.Exists(strHWDrillObjFile) Then
                    If Not bOverwrite Then
                        bImportFile = False
                    End If
                End If
                If bImportFile Then
                    'Unsuppress HW drills
                    UnsuppressHWDrills(cIZElement, True)
                    cIZSceneDoc.Update()
                    'Export the object
                    ExportOBJElement(cIZElement, strHWDrillObjFile, False)
                End If

                'Debug
                Debug.Print(cIZElement.Application.GetOpenDocsCount)

                'Chiude il documento importato
                Try
                    ' The imported model has its own document in the application, found here by
                    ' file path. Closing is tried twice, and the second attempt clears the
                    ' modified flag first.
                    Dim cOpenDoc As ValvaVik.IZDoc = cIZElement.Application.GetOpenDocByName(strFile)
                    If Not cOpenDoc Is Nothing Then
                        Debug.Print(cOpenDoc.Name)
                        cOpenDoc.Close2(True)
                    End If
                Catch ex As Exception
                End Try

                'Chiude il documento importato
                Try
                    Dim cOpenDoc As ValvaVik.IZDoc = cIZElement.Application.GetOpenDocByName(strFile)
                    If Not cOpenDoc Is Nothing Then
                        cOpenDoc.SetModifiedFlag(False)
                        cOpenDoc.Close2(True)
                        Debug.Print(cOpenDoc.Modified)
                    End If
                Catch ex As Exception
                End Try

                'Remove element
                Dim cChildElements() As Object = CType(cIZSceneDoc.GetChildElements, Object())
                ' Every top-level element of the scene document is removed, not just the imported
                ' one, so anything already in that scene is cleared too.
                For i As Integer = 0 To cChildElements.Length - 1
                    Dim cIZElementChild As ValvaVik.IZElement = CType(cChildElements(i), ValvaVik.IZElement)
                    Try
                        If Not cIZElementChild Is Nothing Then
                            cIZElementChild.Remove()
                        End If
                    Catch ex As Exception
                    End Try
                Next

                'Remove to avoid block of closing file
                cIZDoc.SetModifiedFlag(False)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears suppression on the element itself, whatever its type, and recursively on each part
    ''' and assembly below it, so the model exports in full. Other child types keep their state.
    ''' </summary>
    Private Sub UnsuppressChildren(ByVal cIZElement As ValvaVik.IZElement)

        cIZElement.SetSuppressState(False)

        Dim cChildElements() As Object = CType(cIZElement.GetChildren(), Object())
        If Not cChildElements Is Nothing Then

            For i As Integer = 0 To cChildElements.Length - 1

                Dim cIZElementChild As ValvaVik.IZElement = CType(cChildElements(i), ValvaVik.IZElement)

                If cIZElementChild.Type = ValvaVik.eZElementType.Z_ELEMENT_PART Or cIZElementChild.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cIZElementChild.SetSuppressState(False)
                    If cIZElementChild.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        UnsuppressChildren(cIZElementChild)
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Descends through part and assembly children down to their features. Features whose
    ''' upper-cased name contains DRILL or HWDRILL are unsuppressed, and other features are
    ''' suppressed when bSuppressOthers is True. The element passed in keeps its own state.
    ''' </summary>
    Private Sub UnsuppressHWDrills(ByVal cIZElement As ValvaVik.IZElement, ByVal bSuppressOthers As Boolean)

        Dim cChildElements() As Object = CType(cIZElement.GetChildren(), Object())
        If Not cChildElements Is Nothing Then

            For i As Integer = 0 To cChildElements.Length - 1

                Dim cIZElementChild As ValvaVik.IZElement = CType(cChildElements(i), ValvaVik.IZElement)

                If cIZElementChild.Type = ValvaVik.eZElementType.Z_ELEMENT_PART Or cIZElementChild.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    UnsuppressHWDrills(cIZElementChild, bSuppressOthers)
                Else
                    Dim strName As String = cIZElementChild.Name
                    strName = strName.ToUpper
                    If strName.Contains("HWDRILL") Or strName.Contains("DRILL") Then 'LASCIARE DRILL COMPATIBILITA' CON LIBRERIA VECCHIA
                        cIZElementChild.SetSuppressState(False)
                    Else
                        If bSuppressOthers Then
                            cIZElementChild.SetSuppressState(True)
                        End If
                    End If
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' The settings go into the application's shared OBJ export setup, so they stay in effect for
    ''' later exports. Silent mode is switched on and left on.
    ''' </summary>
    Private Sub ExportOBJElement(ByVal cIZElement As ValvaVik.IZElement, ByVal strFileName As String, ByVal bExportMaterials As Boolean)

        Dim cIZBaseAppSetups As ValvaVik.IZBaseAppSetups = CType(cIZElement.Application, ValvaVik.IZBaseAppSetups)

        cIZBaseAppSetups.SilentMode = True
        cIZBaseAppSetups.ObjExportSetup.EndOfLine = ValvaVik.eZEndOfLineType.Z_PC
        cIZBaseAppSetups.ObjExportSetup.GroupObjectsByMaterial = True
        cIZBaseAppSetups.ObjExportSetup.MaxVertexNumForTessellate = 6
        cIZBaseAppSetups.ObjExportSetup.OutputTextureManifest = False
        cIZBaseAppSetups.ObjExportSetup.Tessellate = True
        If bExportMaterials Then
            cIZBaseAppSetups.ObjExportSetup.OutputMaterialFile = True
            cIZBaseAppSetups.ObjExportSetup.OutputTextureCoordinate = True
        Else
            cIZBaseAppSetups.ObjExportSetup.OutputMaterialFile = False
            cIZBaseAppSetups.ObjExportSetup.OutputTextureCoordinate = False
        End If

        'Temp directory
        Dim strTempDirectory As String = System.IO.Path.GetTempPath
        ' A GUID without dashes gives a unique base name of 32 hex characters. Export gets the
        ' path without an extension, and the code below looks for .obj and, with materials, .mtl
        ' added to it.
        Dim strGUIDFileName As String = System.Guid.NewGuid().ToString()
        strGUIDFileName = strGUIDFileName.Replace("-", "")

        Try

            ' Only assemblies are exported through IZAssembly; every other element type is cast to
            ' IZPart. Export errors are swallowed, so the file check below decides whether the
            ' export succeeded.
            If cIZElement.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAssembly As ValvaVik.IZAssembly = CType(cIZElement, ValvaVik.IZAssembly)
                cIZAssembly.Export(strTempDirectory & "\" & strGUIDFileName, ValvaVik.eZModelType.Z_MODEL_WAVEFRONG_OBJ)
            Else
                Dim cIZPart As ValvaVik.IZPart = CType(cIZElement, ValvaVik.IZPart)
                cIZPart.Export(strTempDirectory & "\" & strGUIDFileName, ValvaVik.eZModelType.Z_MODEL_WAVEFRONG_OBJ)
            End If

        Catch ex As Exception
        End Try

        ' If no temp .obj appeared, the target file is left as it was.
        If IO.File.Exists(strTempDirectory & "\" & strGUIDFileName & ".obj") Then
            Try
                ' The copy overwrites the target. The .mtl is copied beside it under the same base
                ' name, then the OBJ's mtllib reference is changed from the GUID name to that base
                ' name.
                IO.File.Copy(strTempDirectory & "\" & strGUIDFileName & ".obj", strFileName, True)
                If bExportMaterials Then
                    IO.File.Copy(strTempDirectory & "\" & strGUIDFileName & ".mtl", System.IO.Path.ChangeExtension(strFileName, ".mtl"), True)
                    FixOBJMaterialPath(strFileName, strGUIDFileName, System.IO.Path.GetFileNameWithoutExtension(strFileName))
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Rewrites strFile line by line through a .tmp copy. A line starting with mtllib and
    ''' containing the temp name becomes "mtllib Bolt_M8.mtl" for Bolt_M8.obj, and all other lines
    ''' are copied unchanged.
    ''' </summary>
    Private Sub FixOBJMaterialPath(ByVal strFile As String, ByVal strTempFileName As String, ByVal strNewFileName As String)

        Try

            ' The original is moved aside so the rewritten file can take its name. If a .tmp is
            ' left from an earlier failed run, the Move throws and the OBJ keeps its GUID
            ' reference.
            Dim strTempOldFile As String = strFile & ".tmp"
            'Rename original file
            IO.File.Move(strFile, strTempOldFile)

            ' Encoding.Default is used for both the reader and the writer, so text is read and
            ' written with the same encoding.
            Dim cStreamWriter As New System.IO.StreamWriter(strFile, False, System.Text.Encoding.Default)
            Dim cStreamReader As New System.IO.StreamReader(strTempOldFile, System.Text.Encoding.Default)

            Dim strLine As String = ""
            ' ReadLine returns Nothing at end of file, which ends the loop without writing an
            ' extra line.
            Do
                strLine = cStreamReader.ReadLine
                If Not strLine Is Nothing Then
                    If strLine.StartsWith("mtllib") AndAlso strLine.Contains(strTempFileName) Then
                        strLine = "mtllib " & strNewFileName & ".mtl"
                        cStreamWriter.WriteLine(strLine)
                    Else
                        cStreamWriter.WriteLine(strLine)
                    End If
                End If
            Loop While Not strLine Is Nothing

            cStreamReader.Close()

            cStreamWriter.Flush()
            cStreamWriter.Close()

            ' The .tmp is deleted only after both streams are closed. An error earlier leaves it
            ' behind, because the Catch does nothing.
            IO.File.Delete(strTempOldFile)

        Catch ex As Exception
        End Try

    End Sub

End Class
