' Exports one part for QCAM. It first handles floating features, then builds a folder and file
' name and writes geometry files in each enabled CAD format. While the part's features are
' suppressed, it writes a sectioned INI file with a header and the panel data. It can then render
' an isolated image and an in-assembly image of the part, and it advances the shared progress bar.
' ExportPart keeps the current part and its element in class fields that the calls it makes work
' on. setTopIShapeRotation binds the Y rotation expressions of a panel's history shapes to its
' parent's Rotation parameter, either as is or negated.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports interop.ValvaVik

Partial Public Class ExportToQCAM
	
	'' ======================================================================
	Private Sub ExportPart(ByVal objTShapePart As Object)
        ' The part is kept in a field because both suppression calls and the Finally block act on
        ' m_objTShapePart rather than on the argument.
        m_objTShapePart = objTShapePart

        ' Lets pending window messages run between parts so the form stays responsive during a
        ' long batch.
        Application.DoEvents()

		AddMessageToReport(Now & "         Start Exporting Part  :" & objTShapePart.instanceshape.name)

		' Parts whose shape name starts with a hyphen are skipped after the start message is
		' logged. Nothing is exported for them, and the progress bar is not advanced.
		If objTShapePart.instanceshape.name.ToString().StartsWith("-") Then Exit Sub

		'' 
		'' Get IZElement for the TShapePart.
		'' 
		m_cIZElement = Utils.XFormTShapeToIZElement(objTShapePart)

        ' A value of 0 removes children that have no face or are invalid, 1 renames them to
        ' FLOATING_FEATURE_NAME, and 2 skips the scan. Any other value scans the children but
        ' changes nothing.
        Dim exportOption As Integer = Utils.GetOperationForFloatingFeatures()
        If (exportOption <> 2) Then
            Try
                Dim ArrayFloatingChildren As IZArray
                Dim cFloatingFeature As IZElement = Nothing

                ArrayFloatingChildren = m_cIZElement.GetChildrenZArray()
                Dim l_iNumElx As Long
                Try

                    ArrayFloatingChildren = m_cIZElement.GetChildrenZArray

                    Dim iChildCount As Integer
                    ArrayFloatingChildren.Count(iChildCount)
                    l_iNumElx = iChildCount
                    ' Walks the children from last to first so that Remove() does not shift the
                    ' indices still to be visited; with 3 children it visits 2, 1, 0, and with
                    ' none the loop body never runs.
                    For i As Integer = l_iNumElx - 1 To 0 Step -1
                        Try


                        ' Get returns the child through its second argument as an Object, which is
                        ' then cast back to IZElement.
                        Dim objFloatingFeature = CType(cFloatingFeature, Object)
                        ArrayFloatingChildren.Get(i, objFloatingFeature)
                        cFloatingFeature = CType(objFloatingFeature, IZElement)
                        Dim bNoface = cFloatingFeature.GetStateStatus(eZElementState.Z_NOFACE)
                        Dim bInvalid = cFloatingFeature.GetStateStatus(eZElementState.Z_INVALID)

                        If bNoface Or bInvalid Then
                            If exportOption = 0 Then
                                cFloatingFeature.Remove()
                            Else
                                If (exportOption = 1) Then
                                    cFloatingFeature.Name = FLOATING_FEATURE_NAME
                                End If
                            End If

                        End If

                        Catch exChild As Exception
                            ' A failure on one child is reported and the loop continues with the
                            ' next lower index.
                            AddMessageToReport(Now & "         Error processing floating feature " & CStr(i) & " in  :" & objTShapePart.instanceshape.name & " - " & exChild.Message)
                        End Try
                    Next i

                Catch ex As Exception

                End Try
            Catch ex As Exception


            End Try
        End If

        '' 
        '' Set up the export FileName. Note that we're removing the Invalid
        '' characters from the name.
        '' 
        Dim cInvalidChars As Char()
        ' These characters are stripped from both the subfolder and the file name below.
        cInvalidChars = System.IO.Path.GetInvalidFileNameChars

        Dim strFolder As String
        strFolder = ""
        ' Mode 0 exports into the root folder, 1 uses the element's name path, and 2 uses the
        ' cabinet assembly's name plus a backslash, or nothing when there is no assembly.
        Select Case Utils.GetQCAMExportStructureFolder()
            Case 0  '' Disabled..do nothing
            Case 1 ''One folder for the same instance, with the element's name
                strFolder = Utils.GetIZElementNamePath(m_cIZElement)
            Case 2
                Dim obj As Object = Utils.GetCabinetAssembly(objTShapePart)
                If Not (obj Is Nothing) Then
                    strFolder = obj.name + "\"
                End If
        End Select

        If Not strFolder = "" Then
            For i As Integer = 0 To cInvalidChars.Length - 1
                ' The backslash is invalid in file names but is kept here so nested folder
                ' separators survive the cleanup.
                If Not (cInvalidChars(i) = "\") Then
                    strFolder = strFolder.Replace(cInvalidChars(i), "")
                End If
            Next
        End If

        Dim strExportName As String

		' The default name is the element name plus its Id, so element Door with Id 42 gives
		' Door_42.
		strExportName = m_cIZElement.Name + "_" + CStr(m_cIZElement.Id)

        ' With the code-part option on, the BOM part number replaces that name; an empty part
        ' number gives NC_Door_42 instead.
        If Utils.GetQCAMFileNameAsCodePart() Then
            Dim cIZ As IZPart = CType(m_cIZElement, IZPart)
            If Not cIZ.BOMPartNumber = "" Then
                strExportName = cIZ.BOMPartNumber
            Else
                strExportName = "NC_" + m_cIZElement.Name + "_" + CStr(m_cIZElement.Id)
            End If
        End If

		' Unlike the folder, the file name loses every invalid character, backslash included.
		For i As Integer = 0 To cInvalidChars.Length - 1
			strExportName = strExportName.Replace(cInvalidChars(i), "")
		Next

		Dim strExportINIFile As Object 'As String

		strExportINIFile = strExportName + ".ini"

		Dim strExportFullName As String 'full path name for exporting geometry

        ' No separator is inserted here or below; export folder, subfolder and file name are
        ' joined exactly as they are.
        strExportFullName = m_strExportFolder + strFolder

		If Not My.Computer.FileSystem.DirectoryExists(strExportFullName) Then
			My.Computer.FileSystem.CreateDirectory(strExportFullName)
		End If

		'' 
		'' If the file already exists, append the Element's Id, so
		'' that sequential Section Names are unique.
		'' 
		If IO.File.Exists(strExportFullName & strExportINIFile) Then
            ' If Door_42.ini already exists, this gives Door_42_42.ini. Geometry files keep
            ' strExportName, while both image names below follow this adjusted INI name.
            strExportINIFile = strExportName + "_" + CStr(m_cIZElement.Id) + ".ini"
        End If


		'' *****************************************
		'' 
		'' Export .SAT, .X_T, .IGS and .STEP
		'' **************************************************
        Try
            With CType(m_cIZElement, IZPart)
                With CType(m_cIZElement.Application, IZBaseAppSetups)

                    ' Silent mode and the IGES setup are applied before any Export call. All
                    ' formats share one Try, so the first failing export skips the rest and is
                    ' written to the report.
                    .SilentMode = True


                    .IgesExportSetup.AllSurfaceAsNurbs = True
                    .IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_SOLID
                End With
                ' Each format is written only when its option is on, all to the same base path,
                ' with the model type argument choosing the format.
                If Utils.IsOKToExportACIS() Then
                    .Export((strExportFullName + strExportName), eZModelType.Z_MODEL_SAT_R16)
                End If
                If Utils.IsOKToExportParasolid() Then
                    .Export((strExportFullName + strExportName), eZModelType.Z_MODEL_X_T_160)
                End If
                If Utils.IsOKToExportIGES() Then
                    .Export((strExportFullName + strExportName), eZModelType.Z_MODEL_IGES)
                End If

                If Utils.IsOKToExportSTEP() Then
                    .Export((strExportFullName + strExportName), eZModelType.Z_MODEL_STEP)
                End If
            End With
        Catch eX As Exception
            AddMessageToReport(Now & "         Error Exporting Geometry for  :" & objTShapePart.instanceshape.name & " - " & eX.Message)
        End Try

        AddMessageToReport(Now & "         Start Suppressing GARDENIAFeatures in  :" & objTShapePart.instanceshape.name)
        ' Features stay suppressed while the INI file is written; the Finally block reverses this
        ' even when writing throws.
        Utils.SetFeaturesSuppressedState(m_objTShapePart, True)
        AddMessageToReport(Now & "         End Suppressing GARDENIAFeatures in  :" & objTShapePart.instanceshape.name)

        '' 
        '' Set up a Stream Writer to write our sectioned .SIF (Section Ini File)
        '' 
        m_strExportINIFile = strExportFullName + strExportINIFile

        Dim bLOK As Boolean
        Dim oWriter As System.IO.StreamWriter
        oWriter = Nothing
        Try
            ' Encoding.Default is the system ANSI code page on .NET Framework. If opening fails,
            ' the features are unsuppressed and the method exits without a progress step.
            oWriter = New System.IO.StreamWriter(m_strExportINIFile, False, System.Text.Encoding.Default)
        Catch eX As Exception
            Utils.SetFeaturesSuppressedState(m_objTShapePart, False)
            MessageBox.Show(eX.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


		'' 
		'' Write a few header comments
		'' 
		Try
		oWriter.WriteLine("#")
		oWriter.WriteLine("# **** Jalsario Engineering Export System ****")
		oWriter.WriteLine("#")
		oWriter.WriteLine("# Element Name  : " + m_cIZElement.Name)
		oWriter.WriteLine("# Element Path  : " + Utils.GetIZElementNamePath(m_cIZElement))
		oWriter.WriteLine("# Scene Name    : " + m_cIZElement.OwningDoc.Name)
		oWriter.WriteLine("#")
		oWriter.WriteLine("#")
		oWriter.WriteLine("ExportVersion = 19.0")

        ' Only a True result counts the part in m_iNumOfFilesExported; the header and the end
        ' marker are written either way.
        bLOK = ExportPanelData(oWriter)
        If bLOK = True Then
            m_iNumOfFilesExported += 1
        End If

        oWriter.WriteLine("#End Of File")
        oWriter.Flush()

        Finally
        ' Closing in Finally releases the file even if ExportPanelData throws. In that case the
        ' exception still leaves the method after this block, so the image and progress steps are
        ' skipped.
        oWriter.Close()

        AddMessageToReport(Now & "         Start UnSuppressing GARDENIAFeatures in  :" & objTShapePart.instanceshape.name)
        ' The features are set suppressed once more, then unsuppressed, and the page is updated so
        ' the display shows the restored state.
        Utils.SetFeaturesSuppressedState(m_objTShapePart, True)
        Utils.SetFeaturesSuppressedState(m_objTShapePart, False)
        objTShapePart.InstanceShape.Page.Update(True)

        AddMessageToReport(Now & "         End UnSuppressing GARDENIAFeatures in  :" & objTShapePart.instanceshape.name)
        End Try

        If Utils.IsOKToExportImageFile Then

            Dim objFeatureParent As Object = Nothing

            objFeatureParent = objTShapePart

            ' The part and every ancestor reached through parent are unsuppressed. The loop stops
            ' at Nothing or at the first access that throws, leaving objFeature as the topmost
            ' ancestor found.
            objFeatureParent.instanceshape.suppressed = False

            Dim objFeature As Object = objFeatureParent

            Do
                Try
                    objFeatureParent = objFeatureParent.parent
                    If Not objFeatureParent Is Nothing Then
                        objFeatureParent.instanceshape.suppressed = False
                        objFeature = objFeatureParent
                    End If
                Catch ex As Exception
                    Exit Do
                End Try
            Loop While Not objFeatureParent Is Nothing

            Try
                ' This call on the top object uses True as its first flag; the same call with
                ' False follows once the image is written.
                Utils.traverseAssemblyForSuppression(objFeature, True, False, False)
            Catch ex As Exception
            End Try

            objTShapePart.displayflag = True
            Dim executionObj = objTShapePart

            ' Sets displayflag on the part and its ancestors, stopping at the first error or at an
            ' object whose TSID is 0, which is itself left unflagged.
            Do
                Try
                    If executionObj.TSID = 0 Then
                        Exit Do
                    End If
                    executionObj.displayflag = True
                    executionObj = executionObj.Parent
                Catch ex As Exception
                    Exit Do
                End Try
            Loop

            objTShapePart.InstanceShape.Page.Update(True)
            Dim ImagesFullName As String  'full path name for exporting images

            ImagesFullName = m_strExportImageFolder + strFolder

            If Not My.Computer.FileSystem.DirectoryExists(ImagesFullName) Then
                My.Computer.FileSystem.CreateDirectory(ImagesFullName)
            End If
            Dim strImagesName As String
            ' Only the file's extension changes, so "Door_42.ini" becomes
            ' "Door_42.jpg".
            strImagesName = ImagesFullName + System.IO.Path.ChangeExtension(CStr(strExportINIFile), ".jpg")

            ' Relies on the class fields m_cIZBaseApp and m_objICPage already being set.
            Utils.ExportISOImage(m_cIZBaseApp, m_objICPage, strImagesName)
            Utils.traverseAssemblyForSuppression(objFeature, False, False, False)
            objTShapePart.InstanceShape.Page.Update(True)
        End If

        If Utils.IsOKToExportInAssemblyImageFile Then
            Dim cAssTshape As Object

            cAssTshape = Utils.GetCabinetAssembly(objTShapePart)

            ' The whole cabinet assembly is made transparent except this part, and transparency is
            ' removed again after the picture. With Door_42.ini the image is named
            ' Door_42_ASS.jpg.
            SetTransparency.traverseModelSettingTranspRICURSIVE(cAssTshape, True)
            SetTransparency.setPartTransparent(objTShapePart.instanceshape, False)
            Dim ImagesFullName As String  'full path name for exporting images

            ImagesFullName = m_strExportImageFolder + strFolder

            If Not My.Computer.FileSystem.DirectoryExists(ImagesFullName) Then
                My.Computer.FileSystem.CreateDirectory(ImagesFullName)
            End If
            Dim strImagesName As String
            strImagesName = ImagesFullName + System.IO.Path.GetFileNameWithoutExtension(CStr(strExportINIFile)) + "_ASS.jpg"
            Utils.ExportISOImage(m_cIZBaseApp, m_objICPage, strImagesName)
            SetTransparency.traverseModelSettingTranspRICURSIVE(cAssTshape, False)
            objTShapePart.InstanceShape.Page.Updatedisplay(True)
        End If

        System.Windows.Forms.Application.DoEvents()
        With m_cProgressBar
            ' A disposed progress bar ends the method here, since nothing is left to do after the
            ' update.
            If .IsDisposed Then
                Exit Sub
            End If
            Try
                ' Maximum is raised when Value + 1 would reach it, so Maximum 10 with Value 9
                ' becomes Maximum 11 with Value 10, and Value never reaches the limit.
                If Not .Maximum > .Value + 1 Then
                    .Maximum += 1
                End If
                .Value += 1
                .Update()
                .Refresh()
            Catch exception As Exception

            End Try
        End With
    End Sub


    ''' <summary>
    ''' For the first triHistory component only, each of its shapes gets a Y rotation expression
    ''' that reads the parent's Rotation parameter, negated when bNegative is True. The collections
    ''' are indexed from 1. With no such component, only the page update runs.
    ''' </summary>
    Private Sub setTopIShapeRotation(ByVal objPanelPart As Object, ByVal bNegative As Boolean)
        If objPanelPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Count > 0 Then
            For i As Integer = 1 To objPanelPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                Dim o = objPanelPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(i)

                If (bNegative = False) Then
                    Utils.SetShapeExpressionRotationY(o, "Parent\Params\Rotation")
                Else
                    Utils.SetShapeExpressionRotationY(o, "-Parent\Params\Rotation")
                End If
            Next
        End If
        objPanelPart.page.update(True)

    End Sub

End Class
