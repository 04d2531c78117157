' Renders JPEG snapshots of the active scene document through the interop library: the whole
' scene, only the current selection, or one element with all unrelated elements left out. Each
' export saves the active camera's position, center of interest and field of view, and, where the
' camera is turned, also its up vector. It may turn the camera to an isometric (1,1,1) view or a
' cabinet view, calls ExportImage2, then writes the saved values back. The constructor walks the
' scene tree once into m_iAllIds, and GetIDOfElementsToHide subtracts the displayed element's own
' ids from that list to get the ids ExportImage2 leaves out. Selection export instead hides
' elements through the selection manager, with ManageSelectionElements and its parent-walking
' helpers. Temp-folder exports return the file path, or an empty string on failure or when the
' active document is not a scene.
Imports interop.ValvaVik

Public Class ExportImage
    ''' <summary>
    ''' ActiveDoc is read from this object at every call, so each export works on whichever document
    ''' is active at that moment, not the one active at construction.
    ''' </summary>
    Private m_cIZBase As IZBaseApp

    ''' <summary>
    ''' Flat list of scene element ids: every top-level element plus, through EvaluateElement, the
    ''' children of every assembly at any depth. It reflects the scene as it was when it was filled,
    ''' so elements added later are not in it and are never hidden by the element exports.
    ''' </summary>
    Private m_iAllIds() As Integer


    Public Sub New(ByVal cIZBase As IZBaseApp)

        Me.m_cIZBase = cIZBase
        ' Starting from Nothing lets EvaluateElement's Nothing branch create the array for the
        ' first id.
        m_iAllIds = Nothing
        ' For a non-scene document the list stays Nothing and GetIDOfElementsToHide builds it on
        ' first use.
        If (m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE) Then
            Dim cIZSceneActiveDoc As IZSceneDoc = m_cIZBase.ActiveDoc
            Dim cIZElem As IZElement = cIZSceneActiveDoc.GetFirstChild()
            ' GetFirstChild/GetNextChild step through the top-level children only; EvaluateElement
            ' does the descent into assemblies.
            While Not cIZElem Is Nothing
                EvaluateElement(cIZElem, m_iAllIds)
                cIZElem = cIZSceneActiveDoc.GetNextChild()
            End While
        End If
    End Sub
    ''' <summary>
    ''' A copy of the picture in strPath, so the file is closed again and the next export can
    ''' overwrite it.
    ''' </summary>
    Public Shared Function LoadImage(ByVal strPath As String) As System.Drawing.Image
        Using fs As New System.IO.FileStream(strPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Using imgFile As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                ' The Bitmap copy draws the pixels into a new in-memory image, so the result stays
                ' valid after both Using blocks dispose the decoded image and the stream; the
                ' caller owns the returned bitmap.
                Return New System.Drawing.Bitmap(imgFile)
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Stretches the image to exactly destinationX by destinationY pixels without keeping the
    ''' aspect ratio, then overwrites the same file as JPEG. Example: a 1200 by 1000 export resized
    ''' to 300 by 300 is squeezed by 4 horizontally and by about 3.33 vertically. Any exception
    ''' gives False; the exports do not check the result, so after a failed resize the full-size
    ''' file stays at the path.
    ''' </summary>
    Private Function ResizeImage(ByVal percorsoImmagine As String, ByVal destinationX As Integer, ByVal destinationY As Integer) As Boolean

        Try
            ' Loading by path keeps the file open until this bitmap is disposed, which is why it
            ' is disposed before the Save that writes to the same path.
            Dim immagineOriginale As New System.Drawing.Bitmap(percorsoImmagine)
            Dim nPX As Integer = immagineOriginale.Width 'Dimensioni attuali
            Dim nPY As Integer = immagineOriginale.Height
            ' A zero or negative size throws here and ends in the False branch.
            Dim ImmagineNuova As New System.Drawing.Bitmap(destinationX, destinationY)
            Dim graphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImmagineNuova)
            ' Bicubic interpolation keeps the downscale from 1200 by 1000 smooth instead of
            ' blocky.
            graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            '*************************
            graphics.DrawImage(immagineOriginale, New System.Drawing.Rectangle(0, 0, destinationX, destinationY), New System.Drawing.Rectangle(0, 0, immagineOriginale.Width, immagineOriginale.Height), System.Drawing.GraphicsUnit.Pixel)
            'ridimensione l'immagine
            graphics.Dispose()
            'libera risorse
            immagineOriginale.Dispose()
            '*************************
            ImmagineNuova.Save(percorsoImmagine, System.Drawing.Imaging.ImageFormat.Jpeg)
            'salva nuova imagineOriginale
            immagineOriginale.Dispose()

            ImmagineNuova.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Takes height before width, while ResizeImage takes width first and ExportImageOfElement
    ''' takes iW, iH. The camera is not moved, so the picture shows the current on-screen view,
    ''' rendered at 1200 by 1000 and then resized to iW by iH.
    ''' </summary>
    Public Function ExportImageOfScene(ByVal iH As Integer, ByVal iW As Integer) As String

        ' Stays the result when the active document is not a scene, so callers get "" rather than
        ' a path to a file that was never written.
        ExportImageOfScene = ""


        Try

            Dim strTempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp
            ' GetRandomFileName already ends in a random extension, so the name has the form
            ' "xxxxxxxx.yyy.jpg". It is new on every call, so successive exports do not overwrite
            ' each other.
            Dim strPath As String = strTempDir & "\" & System.IO.Path.GetRandomFileName & ".jpg"

            If (My.Computer.FileSystem.FileExists(strPath) = True) Then
                My.Computer.FileSystem.DeleteFile(strPath)
            End If


            '' save current camera position
            If (m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE) Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                Dim vrStartPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position()
                Dim vrStartCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest()
                Dim dbStartFOV As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView()

                ' Nothing in the last argument means no element ids are left out of the render.
                cIZSceneDoc.ExportImage2(strPath, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, Nothing)
                ResizeImage(strPath, iW, iH)
                '' restore current camera position
                cIZSceneDoc.CameraMgr.ActiveCamera.Position = vrStartPos
                cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = vrStartCOI
                cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dbStartFOV
                ' The path is returned even when the resize failed, because ResizeImage's result
                ' is not checked.
                ExportImageOfScene = strPath
                Exit Function
            End If
        Catch ex As Exception
            ExportImageOfScene = ""
        End Try

    End Function
    ''' <summary>
    ''' Clears the selection, then selects every top-level part of the five listed kinds and every
    ''' top-level assembly; top-level elements of any other type stay unselected and so are never
    ''' hidden by the selection export.
    ''' </summary>
    Private Sub SelectAllTopLevelElements(ByVal cIZSceneDoc As IZSceneDoc)

        Dim cIZSelMgr As IZSelectionMgr = cIZSceneDoc.SelectionMgr()
        cIZSelMgr.RemoveAllFromSelection()
        Dim cIZElem As IZElement = cIZSceneDoc.GetFirstChild()
        While Not cIZElem Is Nothing
            If (cIZElem.Type = eZElementType.Z_ELEMENT_PART Or
                cIZElem.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or
                cIZElem.Type = eZElementType.Z_ELEMENT_WIRE_PART Or
                cIZElem.Type = eZElementType.Z_ELEMENT_FACET_PART Or
                cIZElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then

                cIZSelMgr.AddElementToSelection(cIZElem, True)

            ElseIf (cIZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then

                cIZSelMgr.AddElementToSelection(cIZElem, True)
            End If

            cIZElem = cIZSceneDoc.GetNextChild()
        End While

    End Sub
    ''' <summary>
    ''' The selection array is read first and used after the selection is cleared. Everything is
    ''' unhidden and the top level is selected. Each chosen element and its related elements are
    ''' then deselected, and HideSelectedElements hides whatever is still selected. After an
    ''' isometric render at 1200 by 1000 and a resize to iW by iH, the camera is restored and all
    ''' elements are unhidden. The user's selection is left empty and earlier hidden states are not
    ''' restored. An empty selection returns "".
    ''' </summary>
    Public Function ExportImageOfSelection(ByVal iH As Integer, ByVal iW As Integer) As String

        Try

            Dim strTempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim strPath As String

            strPath = strTempDir & "\" & System.IO.Path.GetRandomFileName & ".jpg"

            If (My.Computer.FileSystem.FileExists(strPath) = True) Then
                My.Computer.FileSystem.DeleteFile(strPath)
            End If


            '' save current camera position
            If (m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE) Then

                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                Dim iSelElems As Integer = 0
                Dim cIZElem As IZElement = Nothing
                ' The IZArray keeps the original elements after RemoveAllFromSelection, and both
                ' loops below read from it.
                Dim cIZSelArray As IZArray = cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray()

                ' Count writes the number of selected elements into iSelElems through its
                ' argument.
                cIZSelArray.Count(iSelElems)
                If (iSelElems > 0) Then
                    '' make sure all items are visible
                    cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    SelectAllTopLevelElements(cIZSceneDoc)

                    ' Each chosen element is dropped from the selection, and
                    ' ManageSelectionElements replaces its selected ancestor assemblies with their
                    ' other children, so only unrelated elements remain selected.
                    For iI As Integer = 0 To iSelElems - 1
                        cIZSelArray.Get(iI, cIZElem)
                        cIZSceneDoc.SelectionMgr.RemoveElementFromSelection(cIZElem)
                        ManageSelectionElements(cIZElem, cIZSceneDoc)
                    Next

                    ' Hides exactly the elements still selected, meaning everything not on a path
                    ' to a chosen element.
                    cIZSceneDoc.SelectionMgr.HideSelectedElements()
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()

                    '' hide really selected elements
                    For iI As Integer = 0 To iSelElems - 1
                        cIZSelArray.Get(iI, cIZElem)
                        cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)

                        ' A cast to IZPart fails for element types that are neither part nor
                        ' assembly; that element is skipped silently.
                        Try
                            If (cIZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                Dim cIZAss As IZAssembly = CType(cIZElem, IZAssembly)
                                cIZAss.IsHidden = False

                            Else
                                Dim cIZPart As IZPart = CType(cIZElem, IZPart)
                                cIZPart.IsHidden = False
                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()

                    ' REDRAW IS MANDATORY
                    cIZSceneDoc.Redraw()
                    ' The refresh runs before the camera is read and moved, so the export sees the
                    ' new hidden state.
                    cIZSceneDoc.Update()

                    Dim vrStartPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position()
                    Dim vrStartCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest()
                    Dim dbStartFOV As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView()
                    Dim vrStartUp As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Up()

                    ' All three components are 1, so the camera goes to the isometric diagonal at
                    ' its current distance from the center of interest.
                    CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
                    cIZSceneDoc.ExportImage2(strPath, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, Nothing)
                    ResizeImage(strPath, iW, iH)
                    cIZSceneDoc.CameraMgr.ActiveCamera.Position = vrStartPos
                    cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = vrStartCOI
                    cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dbStartFOV
                    cIZSceneDoc.CameraMgr.ActiveCamera.Up = vrStartUp
                    ' Brings back every element hidden above, including any the user had hidden
                    ' before the export.
                    cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    ExportImageOfSelection = strPath
                    Exit Function
                End If


            End If

        Catch ex As Exception
            ExportImageOfSelection = ""
            Exit Function
        End Try

        ' Reached only when the active document is not a scene or the selection was empty.
        ExportImageOfSelection = ""

    End Function
    ''' <summary>
    ''' Renders one element directly at iW by iH. When bIsCabinet is set, the camera uses the
    ''' cabinet view, which falls back to isometric for non-assemblies. The scene's hidden states
    ''' are never changed: the ids of all unrelated elements are passed to ExportImage2 instead.
    ''' </summary>
    Public Function ExportImageOfElement(ByVal cIZElement As IZElement, ByVal iW As Integer, ByVal iH As Integer, ByVal bIsCabinet As Boolean) As String

        ExportImageOfElement = ""
        Try
            Dim strTempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim strPath As String = strTempDir & "\" & System.IO.Path.GetRandomFileName & ".jpg"

            If (My.Computer.FileSystem.FileExists(strPath) = True) Then
                My.Computer.FileSystem.DeleteFile(strPath)
            End If

            '' save current camera position
            If (m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE) Then

                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                Dim vrStartPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position()
                Dim vrStartCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest()
                Dim dbStartFOV As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView()
                Dim vrStartUp As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Up()

                If (bIsCabinet = False) Then
                    CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
                Else
                    SetCameraPositionOnCabinet(cIZElement)
                End If

                ' Nothing when every known element is the element itself, one of its ancestors or
                ' one of its descendants, so then nothing is left out.
                Dim iElementsID() As Integer = GetIDOfElementsToHide(cIZSceneDoc, cIZElement)

                ' There is no resize here; iW and iH go directly to the export.
                cIZSceneDoc.ExportImage2(strPath, eZImageFormat.Z_IMAGE_JPG, iW, iH, True, iElementsID)
                cIZSceneDoc.CameraMgr.ActiveCamera.Position = vrStartPos
                cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = vrStartCOI
                cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dbStartFOV
                cIZSceneDoc.CameraMgr.ActiveCamera.Up = vrStartUp
                ExportImageOfElement = strPath
                Exit Function
            End If

        Catch ex As Exception
            ExportImageOfElement = ""
        End Try

    End Function
    ''' <summary>
    ''' Writes to strFolder under the document's name with its extension removed, at 7200 by 6000
    ''' with the current view, replacing any existing file. Example: a document named "Plant.scene"
    ''' gives strFolder\Plant.jpg. The delete happens before the scene check, so for a non-scene
    ''' document the old file is removed and no new one is written. Errors are swallowed.
    ''' </summary>
    Public Sub ExportImageOfScene2(ByVal strFolder As String)


        Try

            ' Name is read before the scene check.
            Dim strFileNameWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(m_cIZBase.ActiveDoc.Name)
            Dim strPath As String
            strPath = strFolder & "\" & strFileNameWithoutExtension & ".jpg"
            If (My.Computer.FileSystem.FileExists(strPath) = True) Then
                My.Computer.FileSystem.DeleteFile(strPath)
            End If

            If (m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE) Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                Dim vrStartPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position()
                Dim vrStartCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest()
                Dim dbStartFOV As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView()

                cIZSceneDoc.ExportImage2(strPath, eZImageFormat.Z_IMAGE_JPG, 7200, 6000, True, Nothing)
                cIZSceneDoc.CameraMgr.ActiveCamera.Position = vrStartPos
                cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = vrStartCOI
                cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dbStartFOV
            End If
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Writes to strFolder at 1200 by 1000 under the element's BOM part number. Unrelated elements
    ''' are left out as in ExportImageOfElement, and the camera goes isometric unless bDontSetISO is
    ''' True. Errors are swallowed, so callers get no sign of a failed export.
    ''' </summary>
    Public Sub ExportImageOfElement2(ByVal cIZElement As IZElement, ByVal strFolder As String, Optional bDontSetISO As Boolean = False)


        Try

            Dim strBom As String = ""
            ' A failed cast for element types that are neither assembly nor part leaves strBom
            ' empty, so the fallback name below is used.
            Try
                If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZAssembly As IZAssembly = CType(cIZElement, IZAssembly)
                    strBom = cIZAssembly.BOMPartNumber
                Else
                    Dim cIZPart As IZPart = CType(cIZElement, IZPart)
                    strBom = cIZPart.BOMPartNumber
                End If
            Catch ex As Exception
            End Try

            ' Example: a part with no BOM number, Name "Door" and Id 42 is written as
            ' NC_Door_42.jpg; the Id keeps same-named elements apart.
            If strBom = "" Then
                ' add Id to default name
                strBom = "NC_" & cIZElement.Name & "_" & cIZElement.Id
            End If
            Dim strPath As String
            strPath = strFolder & "\" & strBom & ".jpg"
            If (My.Computer.FileSystem.FileExists(strPath) = True) Then
                My.Computer.FileSystem.DeleteFile(strPath)
            End If

            If (m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE) Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc

                Dim vrStartPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position()
                Dim vrStartCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest()
                Dim dbStartFOV As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView()
                Dim vrStartUp As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Up()

                If (bDontSetISO = False) Then
                    CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
                End If

                Dim iElementsID() As Integer = GetIDOfElementsToHide(cIZSceneDoc, cIZElement)


                cIZSceneDoc.ExportImage2(strPath, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, iElementsID)
                cIZSceneDoc.CameraMgr.ActiveCamera.Position = vrStartPos
                cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = vrStartCOI
                cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dbStartFOV
                cIZSceneDoc.CameraMgr.ActiveCamera.Up = vrStartUp
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' First pass: SetParentSelectionStatus runs for the element and for each internally linked
    ''' element. Second pass: the linked elements are deselected, along with their assembly
    ''' ancestors. Siblings stay selected and are later hidden, while the element, its linked
    ''' elements and the assemblies above them stay visible. Any exception ends the work silently.
    ''' </summary>
    Private Sub ManageSelectionElements(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)


        Try
            SetParentSelectionStatus(cIZElem, cIZsceneDoc)
            Dim cIZSceneElem As IZSceneElement = cIZElem
            ' A late-bound array, so length and indexing are resolved at run time.
            Dim vrChildren As Object = cIZSceneElem.GetInternallyLinkedElements()

            Dim igChildren As Integer
            Dim cIZChild As IZElement
            For igChildren = 0 To vrChildren.length - 1
                cIZChild = vrChildren(igChildren)
                SetParentSelectionStatus(cIZChild, cIZsceneDoc)
            Next
            For igChildren = 0 To vrChildren.length - 1
                cIZChild = vrChildren(igChildren)
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cIZChild)
                FixParentSelectionStatus(cIZChild, cIZsceneDoc)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks up through assembly ancestors. At each level the parent is deselected and every child
    ''' except the one on the path is selected. Example: top-level assembly A holds P1, P2 and P3,
    ''' and P2 was chosen. A is deselected and P1 and P3 are selected. The recursion on A stops when
    ''' A has no parent. The walk also stops at the first parent that is not an assembly.
    ''' </summary>
    Private Sub SetParentSelectionStatus(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)

        Try
            Dim cIZElemParent As IZElement = cIZElem.GetParent()
            If Not cIZElemParent Is Nothing Then
                If cIZElemParent.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then Return
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cIZElemParent)

                Dim cIZChild As IZElement = cIZElemParent.GetFirstChild()
                While Not cIZChild Is Nothing
                    ' Ids are compared rather than object references, because the child objects
                    ' come from a separate enumeration of the parent.
                    If cIZChild.Id <> cIZElem.Id Then
                        cIZsceneDoc.SelectionMgr.AddElementToSelection(cIZChild, True)
                    End If
                    cIZChild = cIZElemParent.GetNextChild
                End While
                SetParentSelectionStatus(cIZElemParent, cIZsceneDoc)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Deselects each assembly ancestor up the chain but selects no siblings; it runs after
    ''' SetParentSelectionStatus has already selected them.
    ''' </summary>
    Private Sub FixParentSelectionStatus(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)

        Try
            Dim cIZElemParent As IZElement = cIZElem.GetParent()
            If Not cIZElemParent Is Nothing Then
                If cIZElemParent.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then Return
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cIZElemParent)
                FixParentSelectionStatus(cIZElemParent, cIZsceneDoc)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A keep list is built from the element's id, its ancestors' ids and, for assemblies, all
    ''' descendant ids. Every m_iAllIds entry not on the keep list is returned. Example: for a scene
    ''' {A: P1, P2, P3} and B, m_iAllIds is A, P1, P2, P3, B. Displaying P2 keeps {P2, A} and
    ''' returns P1, P3, B. The check is a linear search for each id.
    ''' </summary>
    Private Function GetIDOfElementsToHide(ByVal cIZSceneDoc As IZSceneDoc, ByVal cIZElementToDisplay As IZElement) As Integer()

        ' One-element array (upper bound 0) that holds the displayed element's id.
        Dim iListID(0) As Integer
        ' Built here when the constructor ran while a non-scene document was active.
        If m_iAllIds Is Nothing Then
            Dim cIZElem As IZElement = cIZSceneDoc.GetFirstChild()

            While (Not cIZElem Is Nothing)
                EvaluateElement(cIZElem, m_iAllIds)
                cIZElem = cIZSceneDoc.GetNextChild()
            End While
        End If
        iListID(0) = cIZElementToDisplay.Id
        Dim cIZElement As IZElement = cIZElementToDisplay
        ' Climbs parents until GetParent returns Nothing or throws; either ends the ancestor list.
        Do
            Try
                cIZElement = cIZElement.GetParent
                If cIZElement IsNot Nothing Then
                    Array.Resize(iListID, iListID.Length + 1)
                    iListID(iListID.Length - 1) = cIZElement.Id

                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop While cIZElement IsNot Nothing

        If (cIZElementToDisplay.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
            ' For an assembly the element's own id is appended again; repeats do no harm to the
            ' membership check below.
            EvaluateElement(cIZElementToDisplay, iListID)
        End If
        Dim iArrayId() As Integer = Nothing
        For iCount As Integer = 0 To m_iAllIds.Length - 1
            Dim bFound As Boolean = False
            For iControl As Integer = 0 To iListID.Length - 1
                If m_iAllIds(iCount) = iListID(iControl) Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound = False Then
                ' The result stays Nothing until the first id to hide is found.
                If iArrayId Is Nothing Then
                    Array.Resize(iArrayId, 1)
                    iArrayId(0) = m_iAllIds(iCount)
                Else
                    Array.Resize(iArrayId, iArrayId.Length + 1)
                    iArrayId(iArrayId.Length - 1) = m_iAllIds(iCount)
                End If
            End If
        Next
        GetIDOfElementsToHide = iArrayId

    End Function
    ''' <summary>
    ''' ByRef is needed because Array.Resize replaces the array, and the caller must see the grown
    ''' one. The element's id is appended, and for an assembly each child's id is appended in order,
    ''' recursing into child assemblies. An exception stops the walk and keeps the ids added so far.
    ''' </summary>
    Private Sub EvaluateElement(ByVal cIZElement As IZElement, ByRef iListID() As Integer)

        Try
            If iListID Is Nothing Then
                Array.Resize(iListID, 1)
                iListID(0) = cIZElement.Id
            Else
                Array.Resize(iListID, iListID.Length + 1)
                iListID(iListID.Length - 1) = cIZElement.Id
            End If
            If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                ' GetChildren returns a late-bound array; length and indexing are resolved at run
                ' time.
                Dim campi As Object = cIZElement.GetChildren

                For iI As Integer = 0 To campi.length - 1
                    Dim cChidElement As IZElement = campi(iI)
                    If iListID Is Nothing Then
                        Array.Resize(iListID, 1)
                        iListID(0) = cChidElement.Id
                    Else
                        Array.Resize(iListID, iListID.Length + 1)
                        iListID(iListID.Length - 1) = cChidElement.Id
                    End If
                    If (cChidElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                        EvaluateElement(cChidElement, iListID)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Uses the assembly's bounding box. Entries 0 to 2 and 3 to 5 serve as opposite corners. The
    ''' target is centered in X and Z, and Y is the larger of the two Y values. The point and the
    ''' direction (0,-1,0) are mapped through the element's transform to global coordinates. The
    ''' camera is set from there, turned 30 degrees about the vertical through the target, and then
    ''' spun down by pi/6. Non-assemblies fall back to the isometric view.
    ''' </summary>
    Private Sub SetCameraPositionOnCabinet(ByVal cIZElement As IZElement)

        If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

            Dim cIZAss As IZAssembly = CType(cIZElement, IZAssembly)
            Dim bbox As Object = cIZAss.GetBoundingBox(True)
            Dim centerZero As ZMathPoint = New ZMathPoint
            centerZero.X = (bbox(0) + bbox(3)) / 2
            centerZero.Y = Math.Max(bbox(1), bbox(4))
            centerZero.Z = (bbox(2) + bbox(5)) / 2
            Dim vectorZero As New ZMathVector
            vectorZero.X = 0
            vectorZero.Y = -1
            vectorZero.Z = 0
            Dim cIZSceneElement As IZSceneElement = cIZElement
            Dim cIZMatrix As IZMathMatrix = cIZSceneElement.GetTransformToGlobal
            centerZero.TransformBy(cIZMatrix)
            vectorZero.TransformBy(cIZMatrix)
            Dim camPosPoint As New ZMathVector
            camPosPoint.X = centerZero.X
            camPosPoint.Y = centerZero.Y
            camPosPoint.Z = centerZero.Z

            ' Offsets the camera point from the target by -0.05 along the transformed direction,
            ' so it does not sit on the target itself.
            camPosPoint.MoveAlongVector(vectorZero, -0.05)

            Dim Z As New ZMathVector
            Z.X = 0
            Z.Y = 0
            Z.Z = 1

            ' '=========== ruotiamo
            Dim RotationAngleDegrees As Double = 30
            ' Standard 2D rotation of the camera's offset from the target in the XY plane; Z is
            ' unchanged. Example: an offset of (0, 0.05) becomes about (-0.025, 0.0433) for 30
            ' degrees.
            Dim newX As Double = centerZero.X + ((camPosPoint.X - centerZero.X) * Math.Cos(RotationAngleDegrees * Math.PI / 180)) - ((camPosPoint.Y - centerZero.Y) * Math.Sin(RotationAngleDegrees * Math.PI / 180))
            Dim newY As Double = centerZero.Y + ((camPosPoint.X - centerZero.X) * Math.Sin(RotationAngleDegrees * Math.PI / 180)) + ((camPosPoint.Y - centerZero.Y) * Math.Cos(RotationAngleDegrees * Math.PI / 180))
            camPosPoint.X = newX
            camPosPoint.Y = newY
            ' '=========== stop ruotiamo


            Dim camera As IZCamera

            Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
            camera = cIZSceneDoc.CameraMgr.ActiveCamera

            'y cen z pos
            camera.Position = camPosPoint.Data()
            camera.CenterOfInterest = centerZero.Data()
            ' Z holds (0,0,1), so global +Z is screen-up before the spin below.
            camera.Up = Z.Data()

            ' Read back as the camera's own values, in the form CreateCameraUtil expects.
            Dim objCamPos = camera.Position
            Dim objCamCen = camera.CenterOfInterest
            Dim objCamUp = camera.Up

            Dim obj As IZObjectCreator = m_cIZBase
            ' Arguments go in the order center, position, up; GetData below fills the same three
            ' variables in that order.
            Dim oIZCamUtil As IZCameraUtil = obj.CreateCameraUtil(objCamCen, objCamPos, objCamUp)

            ' pi/6 is a further 30 degrees.
            oIZCamUtil.SpinDown(Math.PI / 6)

            oIZCamUtil.GetData(objCamCen, objCamPos, objCamUp)

            camera.Position = objCamPos
            camera.CenterOfInterest = objCamCen
            camera.Up = objCamUp
        Else
            Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
            CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
        End If
    End Sub
    ''' <summary>
    ''' Keeps the center of interest and the current distance and places the camera on a diagonal
    ''' from it. Example: a distance of 10 gives dbDist = 10/sqrt(3), about 5.774, and a new
    ''' position at center + (5.774, 5.774, 5.774), still 10 away. The distance is kept only when
    ''' each component is +1 or -1.
    ''' </summary>
    Private Sub CameraAlongAngleVect(ByVal cIZSceneDoc As IZSceneDoc, ByVal dirX As Integer, ByVal dirY As Integer,
                                     ByVal dirZ As Integer)

        Dim vrTgtCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest()
        Dim vrPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position()
        Dim vrUp As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Up()
        Dim dbDist As Double
        Dim idirZneg As Integer = -1 * dirZ

        Dim dbTotalDist As Double = Math.Sqrt((vrTgtCOI(0) - vrPos(0)) ^ 2 + (vrTgtCOI(1) - vrPos(1)) ^ 2 +
                           (vrTgtCOI(2) - vrPos(2)) ^ 2)
        ' Dividing by 3 under the root shares the squared distance equally over the three axes.
        dbDist = Math.Sqrt(dbTotalDist ^ 2 / 3)

        vrPos(0) = vrTgtCOI(0) + dirX * dbDist
        vrPos(1) = vrTgtCOI(1) + dirY * dbDist
        vrPos(2) = vrTgtCOI(2) + dirZ * dbDist
        cIZSceneDoc.CameraMgr.ActiveCamera.Position = vrPos

        ' For (1,1,1) the up vector becomes (-1,-1,1), so screen-up leans toward +Z.
        vrUp(0) = dirX * idirZneg
        vrUp(1) = dirY * idirZneg
        vrUp(2) = 1
        cIZSceneDoc.CameraMgr.ActiveCamera.Up = vrUp

    End Sub

End Class
