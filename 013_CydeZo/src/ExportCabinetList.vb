' Builds an Excel cabinet list for the checked children of a tree node and saves it beside the
' active CAD document, using the Infragistics Excel library. ICPage must be set first, because it
' captures the page and resolves the application object that every later step reads.
' StartExportCabinetList proposes a file name and asks the user where to save. ExportCabinets then
' opens a template workbook or creates a blank one and picks the target sheet. ExportBOMCabinets
' fills in the sheet's $ tags, finds the start anchor and hands each checked cabinet to a block
' writer, which moves the shared row counter down by seven for every block it writes.
Imports System.Runtime.InteropServices
Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports interop.ValvaVik
Imports System.IO
Imports System.Runtime.Remoting
Imports JalsarioMain

Public Class ExportCabinetList

    ''' <summary>
    ''' Page object, accessed late-bound; its Name gives the suggested file name and its Application
    ''' gives the engine.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Engine resolved in ICPage. It is read for the active document's folder, its custom
    ''' properties and image export, so nothing works before ICPage succeeds.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' Zero-based anchor row and column for the first block. ExportBOMCabinets resets them to 5 and
    ''' 1, which is cell B6 in A1 terms, and a "startbom" cell in the template overrides them.
    ''' </summary>
    Private m_iStartRow As Integer
    Private m_iStartCol As Integer
    ''' <summary>
    ''' Image exporter, created anew for each export in ExportBOMCabinets before any block writer
    ''' runs, since both writers call it.
    ''' </summary>
    Private m_cExportImage As ExportImage

    Public WriteOnly Property ICPage() As Object

        Set(ByVal Value As Object)

            ' Late-bound holder, so whichever application member exists can be read without a
            ' compile-time type.
            Dim obj As Object

            m_objPage = Value
            'inizializzo direttamente la mia variabile motore

            On Error Resume Next

            ' Under On Error Resume Next, a missing member leaves obj as Nothing instead of
            ' throwing, which lets the second member be tried.
            obj = m_objPage.Application.ZIronCADApp

            If obj Is Nothing Then
                obj = m_objPage.Application.ZInovateApp
            End If

            If obj Is Nothing Then
                ' If neither member yields an object, m_cIZBaseApp keeps its earlier value, which
                ' is Nothing on a fresh instance. The page is still stored.
                Exit Property
            End If

            m_cIZBaseApp = obj

        End Set
    End Property

    ''' <summary>
    ''' Entry point: builds the suggested path, lets the user confirm or change it, and exports only
    ''' if a file was chosen. m_objPage and m_cIZBaseApp must already be set through ICPage.
    ''' </summary>
    Sub StartExportCabinetList(ByVal cNode As UltraTreeNode)

        ' serve per i doppi giochi
        Dim m_cOikLic As JalsarioMain.JalsarioLic

        Dim lRes As Long, lRes2 As Long

        m_cOikLic = New JalsarioLic()

        lRes = 0
        lRes2 = 0

        Dim strName As String
        Dim strFilePath As String, strFile As String

        'compute FILE PATH -> document current folder
        strName = m_objPage.name
        ' Replace is case-sensitive and acts anywhere in the name; e.g. "Kitchen.ics" becomes
        ' "Kitchen.xlsx", while a name without ".ics" keeps its text and gets its extension from
        ' the template format later.
        strName = strName.Replace(".ics", ".xlsx")

        ' Runs before the folder and prefix are added, so any path separator inside the page name
        ' becomes "_" and cannot create subfolders.
        strName = VerifyFileName(strName)

        ' GetDirectoryName returns an empty string when the document name holds no folder, and
        ' then only the bare file name is suggested.
        strFilePath = Path.GetDirectoryName(m_cIZBaseApp.ActiveDoc.Name)

        If strFilePath <> "" Then
            strFilePath = strFilePath & "\"
        End If

        ' E.g. folder "D:\Jobs" and page "Kitchen.ics" give "D:\Jobs\CAB-Kitchen.xlsx".
        strFile = strFilePath & "CAB-" & strName

        strFile = SelectFileExcelToSave(strFile)

        'if null return
        If strFile = "" Then
            Exit Sub
        End If

        'exporting Excel file Format
        ExportCabinets(strFile, cNode)


    End Sub

   
    ''' <summary>
    ''' Picks a workbook (template copy or blank), forces the save extension to match the workbook's
    ''' format, finds or adds the cabinet sheet, fills it and on success saves and opens the file.
    ''' </summary>
    Private Sub ExportCabinets(ByVal strXSLFile As String, ByVal cMainNode As UltraTreeNode)

        Dim strTemplateFile As String
        Try
            'Set the Workbook
            strTemplateFile = ""
            Dim cIWOrkBook As Workbook = Nothing

            Dim m_strDefaultPath As String

            m_strDefaultPath = Utils.GetCabinetFolder()
            'SeedCabinetList.xls
            Dim arrFiles() As String
            ' The first file GetFiles returns is taken as the template, whatever its extension.
            arrFiles = System.IO.Directory.GetFiles(m_strDefaultPath, "SeedCabinetList.*")
            If arrFiles.Length > 0 Then
                strTemplateFile = arrFiles(0)
                'Load the Template if found
                Try
                    ' The template is loaded from a copy in the temp folder, so the seed file
                    ' itself is never opened for writing or saved over.
                    Dim sTempFile As String = Path.GetTempPath & "\" & Path.GetFileName(strTemplateFile)

                    'copy the template in TEMP Dir for protection
                    File.Copy(strTemplateFile, sTempFile, True)
                    'load the TEMP file
                    cIWOrkBook = Workbook.Load(sTempFile)

                    ' Makes the extension agree with the format actually loaded. E.g. if the user
                    ' picked "CAB-A.xlsx" but the template is Excel 97-2003, the file is saved as
                    ' "CAB-A.xls".
                    Select Case cIWOrkBook.CurrentFormat
                        Case Infragistics.Documents.Excel.WorkbookFormat.Excel2007
                            If Path.GetExtension(strXSLFile).ToLower <> ".xlsx" Then
                                strXSLFile = Path.ChangeExtension(strXSLFile, ".xlsx")
                            End If
                        Case Infragistics.Documents.Excel.WorkbookFormat.Excel2007MacroEnabled
                            If Path.GetExtension(strXSLFile).ToLower <> ".xlsm" Then
                                strXSLFile = Path.ChangeExtension(strXSLFile, ".xlsm")
                            End If

                        Case Infragistics.Documents.Excel.WorkbookFormat.Excel97To2003
                            If Path.GetExtension(strXSLFile).ToLower <> ".xls" Then
                                strXSLFile = Path.ChangeExtension(strXSLFile, ".xls")
                            End If
                    End Select

                Catch ex As Exception
                    ' Any copy or load failure falls back to a blank workbook chosen by extension
                    ' in the next block.
                    cIWOrkBook = Nothing
                End Try

            End If

            Try

                Dim cWB As Workbook = Nothing

                If cIWOrkBook Is Nothing Then
                    ' The extension is compared as typed, without ToLower, so ".XLSX" or any other
                    ' extension matches no case. cWB then stays Nothing and nothing is written or
                    ' reported.
                    Select Case Path.GetExtension(strXSLFile)
                        Case ".xlsx"
                            cWB = New Workbook(WorkbookFormat.Excel2007)
                        Case ".xlsm"
                            cWB = New Workbook(WorkbookFormat.Excel2007MacroEnabled)
                        Case ".xls"
                            cWB = New Workbook(WorkbookFormat.Excel97To2003)
                    End Select
                Else
                    cWB = cIWOrkBook
                End If

                If Not cWB Is Nothing Then

                    Dim cWSheet As Worksheet = Nothing

                    'set the formato is as excel 
                    cWB.CellReferenceMode = Infragistics.Documents.Excel.CellReferenceMode.A1

                    'Set the WorkSHeet
                    For i As Integer = 0 To cWB.Worksheets.Count - 1
                        ' Sheet names are matched case-insensitively, so a template sheet with the
                        ' same name in any casing is reused along with its layout and tags.
                        If cWB.Worksheets(i).Name.ToUpper = My.Resources.SN_EXCEL_CAB_SHEETNAME.ToUpper Then
                            cWSheet = cWB.Worksheets(i)
                            Exit For
                        End If
                    Next

                    'if not found Create it
                    If cWSheet Is Nothing Then
                        cWSheet = cWB.Worksheets.Add(My.Resources.SN_EXCEL_CAB_SHEETNAME)
                    End If

                    'Select All Cabinets
                    If ExportBOMCabinets(cWSheet, cMainNode) Then
                        ' Saving and opening happen only when the sheet was filled without an
                        ' exception. Process.Start opens the file with its shell-associated
                        ' program.
                        cWB.Save(strXSLFile)
                        Process.Start(strXSLFile)
                    End If

                End If

            Catch ex As Exception

                ' Failures while building or saving are reported here; a missing cabinet folder
                ' or other failure before this Try is reported by the outer Catch.
                MessageBox.Show("Error Saving the MSExcelFile:" & vbCrLf & ex.Message,
                                "Jalsario",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)

            End Try

        Catch ex As Exception
            MessageBox.Show("Error exporting the cabinet list:" & vbCrLf & ex.Message,
                            "Jalsario",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True after all checked cabinets are written. On an exception it shows a message and
    ''' falls through with the default False, so the caller saves nothing.
    ''' </summary>
    Private Function ExportBOMCabinets(ByVal cWorkSheet As Worksheet, ByVal cMainNode As UltraTreeNode) As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            'default Start Col and Start Row
            m_iStartRow = 5
            ' Defaults apply when the template has no "startbom" cell in the scanned area or a
            ' blank workbook is used.
            m_iStartCol = 1

            'Substitute the Tags for Document Properties
            FillDocumentData(cWorkSheet)
            'found the start cell
            GetEXCELStartCell(cWorkSheet, m_iStartCol, m_iStartRow)

            'uso cExportImage per ottenere immagine
            m_cExportImage = New ExportImage(m_cIZBaseApp)

            Dim iRow, iStartCol As Integer

            'set the Start Row and Start Colum from where insert data
            iRow = m_iStartRow
            iStartCol = m_iStartCol

            Dim cItemNode As UltraTreeNode

            ' Only direct children are visited. Checked and indeterminate nodes are both exported,
            ' and nodes whose DataKey is Nothing are skipped.
            For i As Integer = 0 To cMainNode.Nodes.Count - 1
                cItemNode = cMainNode.Nodes(i)
                If cItemNode.CheckedState <> CheckState.Unchecked Then


                    Dim cData As Object
                    cData = cItemNode.DataKey

                    If Not cData Is Nothing Then

                        ' Chooses the block writer. Both writers take iRow by reference and
                        ' advance it only when they write a block, so skipped items leave no gap.
                        If Not Utils.IsPROActiveElement(cData.instanceshape) Then


                            SetEXCELCabinetData(cWorkSheet, cItemNode, iStartCol, iRow)
                        Else

                            SetEXCELPROActiveData(cWorkSheet, cItemNode, iStartCol, iRow)

                        End If

                    End If

                End If
            Next

            Cursor.Current = Cursors.Default

            Return True

        Catch ex As Exception
            MessageBox.Show("Error filling the MSExcel sheet:" & vbCrLf & ex.Message,
                            "Jalsario",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try

    End Function


    ''' <summary>
    ''' Replaces every cell in rows 0-40 and columns 0-20 whose text starts with "$" with a document
    ''' property. A "$" cell that GetDocumentProperty does not recognise becomes an empty string.
    ''' Errors end the scan silently.
    ''' </summary>
    Private Sub FillDocumentData(ByVal cWorkSheet As Worksheet)

        Try

            For i As Integer = 0 To 40
                For j As Integer = 0 To 20
                    If Not cWorkSheet.Rows(i).Cells(j).Value Is Nothing Then
                        If ((cWorkSheet.Rows(i).Cells(j).Value).ToString.StartsWith("$")) Then
                            cWorkSheet.Rows(i).Cells(j).Value = GetDocumentProperty((cWorkSheet.Rows(i).Cells(j).Value).ToString)
                        End If
                    End If
                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Scans the same 41x21 area for the first cell whose text is "startbom" in any casing, row by
    ''' row. Its zero-based position becomes the anchor, and the first block's name label then
    ''' overwrites that cell.
    ''' </summary>
    Private Sub GetEXCELStartCell(ByVal cWorkSheet As Worksheet, ByRef iStartCol As Integer, ByRef iStartRow As Integer)

        Try

            For i As Integer = 0 To 40
                For j As Integer = 0 To 20
                    If Not cWorkSheet.Rows(i).Cells(j).Value Is Nothing Then
                        If ((cWorkSheet.Rows(i).Cells(j).Value).ToString.ToLower = "startbom") Then
                            iStartRow = i
                            iStartCol = j
                            Exit Sub
                        End If
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
    End Sub

#Region "Write Excel file"

    ''' <summary>
    ''' Writes a seven-row block for one cabinet assembly: labels in the anchor column, bold values
    ''' one column right, and an optional picture two columns right. E.g. with the anchor at row 8,
    ''' column 2 (C9), labels go in C9-C13, values in D9-D13, the picture spans E9-E14 and the next
    ''' block starts at row 15.
    ''' </summary>
    Private Sub SetEXCELCabinetData(ByVal cWorkSheet As Worksheet, ByVal cCabNode As UltraTreeNode, ByVal iStartCol As Integer, ByRef iRow As Integer)

        Try

            Dim cData As Object
            cData = cCabNode.DataKey

            ' Single-panel assemblies and elements that are not assemblies produce no rows and
            ' leave iRow unchanged.
            If Not Utils.IsSinglePanelAssembly(cData.instanceshape) Then

                Dim cElement As IZElement
                cElement = Utils.XFormTShapeToIZElement(cData)

                If cElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                    Dim cZSeedCabinet As IZAssembly

                    cZSeedCabinet = cElement

                    Dim strPrN, strDeN As String, iCount As Integer, dblWidth, dblDepth, dblHeight As Double

                    strPrN = cZSeedCabinet.BOMPartNumber
                    strDeN = cZSeedCabinet.BOMDescription
                    iCount = 1
                    If cZSeedCabinet.UseUserSetBOMQuantity Then
                        iCount = cZSeedCabinet.UserSetBOMQuantity
                    End If

                    Utils.GetSizeboxDimension(cData.instanceshape, dblWidth, dblDepth, dblHeight)

                    ' Rounding to two decimals keeps the dimension text short.
                    dblWidth = Math.Round(dblWidth, 2)
                    dblHeight = Math.Round(dblHeight, 2)
                    dblDepth = Math.Round(dblDepth, 2)

                    cWorkSheet.Rows(iRow + 0).Cells(iStartCol).Value = My.Resources.SN_BOM_NAME
                    cWorkSheet.Rows(iRow + 1).Cells(iStartCol).Value = My.Resources.SN_BOM_CODE
                    cWorkSheet.Rows(iRow + 2).Cells(iStartCol).Value = My.Resources.SN_BOM_DESCR
                    cWorkSheet.Rows(iRow + 3).Cells(iStartCol).Value = My.Resources.SN_BOM_DIMENSION
                    cWorkSheet.Rows(iRow + 4).Cells(iStartCol).Value = My.Resources.SN_BOM_NOTES


                    CType(cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 1).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 2).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 3).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 4).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220

                    CType(cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 1).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 2).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 3).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 4).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True


                    cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 1).Value = cElement.Name
                    cWorkSheet.Rows(iRow + 1).Cells(iStartCol + 1).Value = strPrN
                    cWorkSheet.Rows(iRow + 2).Cells(iStartCol + 1).Value = strDeN
                    ' Width, height and depth, in that order. The comma replacement gives a dot
                    ' separator whatever the culture; e.g. 600.456, 720 and 560 on a comma locale
                    ' become "600.46x720x560".
                    cWorkSheet.Rows(iRow + 3).Cells(iStartCol + 1).Value = dblWidth.ToString().Replace(",", ".") _
                                                                           & "x" & dblHeight.ToString().Replace(",", ".") _
                                                                           & "x" & dblDepth.ToString().Replace(",", ".")
                    cWorkSheet.Rows(iRow + 4).Cells(iStartCol + 1).Value = ""

                    ' GetSetting reads the VB program-settings registry area. When the value is
                    ' missing the default 1 applies, so pictures are exported unless the setting
                    ' is turned off.
                    If GetSetting("JalsarioEng-BOM", "Dialog", "ExportPictures", 1) Then

                        Dim strImageFilePath As String
                        ' An empty path means no image was produced, and the block is written
                        ' without a picture.
                        strImageFilePath = m_cExportImage.ExportImageOfElement(cElement, 600, 500, True)
                        'assegna immagine

                        If strImageFilePath <> "" Then

                            ''Load the Image
                            Dim img As System.Drawing.Image = ExportImage.LoadImage(strImageFilePath)

                            Dim pic As WorksheetImage = New WorksheetImage(img)
                            ' The picture is anchored from the top-left of row iRow to row iRow+5
                            ' in one column, so it covers the five text rows plus one more. The
                            ' advance by 7 then leaves one empty row before the next block.
                            Dim startCell As WorksheetCell = cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 2)
                            Dim endCell As WorksheetCell = cWorkSheet.Rows(iRow + 5).Cells(iStartCol + 2)

                            pic.TopLeftCornerCell = startCell
                            pic.TopLeftCornerPosition = New System.Drawing.PointF(0, 0)
                            pic.BottomRightCornerCell = endCell
                            pic.BottomRightCornerPosition = New System.Drawing.PointF(100, 100)
                            cWorkSheet.Shapes.Add(pic)


                        End If
                    End If

                    ' Reached only when the whole block succeeded. An exception earlier leaves
                    ' partial writes and iRow unchanged, and the swallowing Catch lets the next
                    ' cabinet write over the same rows.
                    iRow = iRow + 7

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same block layout as SetEXCELCabinetData for PRO-active elements, but the dimension label
    ''' and value stay empty and the picture is rendered at 1800x1600 instead of 600x500.
    ''' </summary>
    Private Sub SetEXCELPROActiveData(ByVal cWorkSheet As Worksheet, ByVal cCabNode As UltraTreeNode, ByVal iStartCol As Integer, ByRef iRow As Integer)

        Try

            Dim cData As Object
            cData = cCabNode.DataKey

            If Not Utils.IsSinglePanelAssembly(cData.instanceshape) Then

                Dim cElement As IZElement
                cElement = Utils.XFormTShapeToIZElement(cData)

                If cElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                    Dim cZSeedCabinet As IZAssembly

                    cZSeedCabinet = cElement

                    Dim strPrN, strDeN As String, iCount As Integer

                    strPrN = cZSeedCabinet.BOMPartNumber
                    strDeN = cZSeedCabinet.BOMDescription
                    iCount = 1
                    If cZSeedCabinet.UseUserSetBOMQuantity Then
                        iCount = cZSeedCabinet.UserSetBOMQuantity
                    End If


                    cWorkSheet.Rows(iRow + 0).Cells(iStartCol).Value = My.Resources.SN_BOM_NAME
                    cWorkSheet.Rows(iRow + 1).Cells(iStartCol).Value = My.Resources.SN_BOM_CODE
                    cWorkSheet.Rows(iRow + 2).Cells(iStartCol).Value = My.Resources.SN_BOM_DESCR
                    cWorkSheet.Rows(iRow + 3).Cells(iStartCol).Value = ""
                    cWorkSheet.Rows(iRow + 4).Cells(iStartCol).Value = My.Resources.SN_BOM_NOTES


                    CType(cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 1).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 2).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 3).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220
                    CType(cWorkSheet.Rows(iRow + 4).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Height = 220

                    CType(cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 1).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 2).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 3).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    CType(cWorkSheet.Rows(iRow + 4).Cells(iStartCol + 1), WorksheetCell).CellFormat.Font.Bold = ExcelDefaultableBoolean.True


                    cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 1).Value = cElement.Name
                    cWorkSheet.Rows(iRow + 1).Cells(iStartCol + 1).Value = strPrN
                    cWorkSheet.Rows(iRow + 2).Cells(iStartCol + 1).Value = strDeN
                    cWorkSheet.Rows(iRow + 3).Cells(iStartCol + 1).Value = ""
                    cWorkSheet.Rows(iRow + 4).Cells(iStartCol + 1).Value = ""


                    ' Uses the same registry setting, with a default of 1, as the cabinet writer.
                    If GetSetting("JalsarioEng-BOM", "Dialog", "ExportPictures", 1) Then
                        Dim strImageFilePath As String
                        strImageFilePath = m_cExportImage.ExportImageOfElement(cElement, 1800, 1600, True)

                        'assegna immagine
                        ''Load the Image
                        If strImageFilePath <> "" Then


                            Dim img As System.Drawing.Image = ExportImage.LoadImage(strImageFilePath)

                            Dim pic As WorksheetImage = New WorksheetImage(img)
                            Dim startCell As WorksheetCell = cWorkSheet.Rows(iRow + 0).Cells(iStartCol + 2)
                            Dim endCell As WorksheetCell = cWorkSheet.Rows(iRow + 5).Cells(iStartCol + 2)

                            pic.TopLeftCornerCell = startCell
                            pic.TopLeftCornerPosition = New System.Drawing.PointF(0, 0)
                            pic.BottomRightCornerCell = endCell
                            pic.BottomRightCornerPosition = New System.Drawing.PointF(100, 100)
                            cWorkSheet.Shapes.Add(pic)

                        End If
                    End If

                    ' As in the cabinet writer, the row advances only after a complete block.
                    iRow = iRow + 7

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows a save dialog seeded with the suggested path and returns the chosen path, or an empty
    ''' string on cancel, which makes StartExportCabinetList stop.
    ''' </summary>
    Private Function SelectFileExcelToSave(ByVal strSuggestedFile As String) As String

        Dim dlgSave As New SaveFileDialog

        Dim iRes As Integer

        dlgSave.FileName = strSuggestedFile

        If strSuggestedFile <> "" Then
            ' With a suggestion, the dialog opens in the suggestion's folder. That folder is empty
            ' when the suggestion has no folder part.
            dlgSave.RestoreDirectory = False

            ' Set the initial drive and path

            dlgSave.InitialDirectory() = Path.GetDirectoryName(strSuggestedFile)
        Else
            dlgSave.RestoreDirectory = True
        End If
        dlgSave.Title = "Jalsario Cabinet BOM - Select XLS file to save"
        ' Four filter entries. The first one, which is the default, shows all three Excel
        ' extensions.
        dlgSave.Filter = "All Excel Files (*.xlsx; *.xls; *.xlsm)|*.xlsx;*.xls;*.xlsm|Excel 2007-2010 Files(*.xlsx)|*.xlsx|Excel 97-2003 Files(*.xls)|*.xls|Excel Macro Files(*.xlsm)|*.xlsm"

        iRes = dlgSave.ShowDialog()

        If iRes = DialogResult.OK Then

            Return dlgSave.FileName

        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Replaces each character the platform forbids in file names with "_"; e.g. "A/B:1.xlsx"
    ''' becomes "A_B_1.xlsx".
    ''' </summary>
    Private Function VerifyFileName(ByVal strName As String) As String

        VerifyFileName = strName
        Dim aInvalids() As Char
        aInvalids = Path.GetInvalidFileNameChars
        For i As Integer = 0 To aInvalids.Length - 1
            VerifyFileName = VerifyFileName.Replace(aInvalids(i), "_")
        Next
    End Function

    ''' <summary>
    ''' Maps a tag to a custom property of the active document. Matching is exact and case-sensitive
    ''' on the whole cell text, so "$title" or "$Title " fall to the empty default.
    ''' </summary>
    Private Function GetDocumentProperty(ByVal strProperty As String) As String

        Dim cZDoc As IZDoc

        cZDoc = m_cIZBaseApp.ActiveDoc

        Dim cProperty As IZCustomDocPropertiesMgr
        cProperty = cZDoc.CustomDocPropertiesMgr

        Dim strRes As String = ""

        'if not found property

        Select Case strProperty

            Case "$Title"
                strRes = cProperty.Item("GARDENIATitle")
            Case "$Project"
                strRes = cProperty.Item("GARDENIAProject")
            Case "$Revision"
                strRes = cProperty.Item("GARDENIARevision")
            Case "$Version"
                strRes = cProperty.Item("GARDENIAVersion")
            Case "$Author"
                strRes = cProperty.Item("GARDENIAAuthor")
            Case "$State"
                strRes = cProperty.Item("GARDENIAState")
            Case "$Date"
                strRes = cProperty.Item("GARDENIADate")
            Case "$Description"
                strRes = cProperty.Item("GARDENIADescription")
            Case "$CodeProduction"
                strRes = cProperty.Item("GARDENIACodeProduction")
            Case "$CodeClient"
                strRes = cProperty.Item("GARDENIACodeClient")
            Case "$Client"
                strRes = cProperty.Item("GARDENIAClient")

        End Select


        Return strRes

    End Function


#End Region


End Class
