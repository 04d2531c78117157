' Builds a hardware bill of materials from checked nodes of a tree and writes it to an Excel
' workbook using the Infragistics document library. StartExportHWElements asks for a target file
' and loads an optional price list; ExportToXLS then picks a seed workbook or a new one, and
' ExportHWComponents fills it. Placeholders are replaced and a "startbom" anchor is located before
' titles and item rows are written. Rows are collected recursively into a list of HWData, merged
' by part code, priced from the price sheet or a custom property, and optionally also written to a
' semicolon-separated import file.
Imports Infragistics.Documents
Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports interop.ValvaVik
Imports System.IO
Imports System.Windows.Forms

Public Class ExportHWElements
    ' ---------------
    '    DATI
    '---- -------------
    Dim m_objPage As Object
    Dim m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' First worksheet of the optional price list, loaded by SetExcelWSheetPrices; it stays Nothing
    ''' when the list is missing, and GetHWPriceFromExcelSheet then finds no prices.
    ''' </summary>
    Dim m_cWorkSheetHWPrices As Excel.Worksheet
    ''' <summary>
    ''' Zero-based row and column of the title row; ExportHWComponents gives them defaults, which
    ''' GetEXCELStartCell may override. SetExcelTitles then moves the row to the first data row.
    ''' </summary>
    Private m_iStartRow As Integer
    Private m_iStartCol As Integer
    ''' <summary>
    ''' Column offsets added to the start column for each output field. ExportHWComponents assigns
    ''' them before any writing. Description and name share an offset because the name is only
    ''' written when the description is empty.
    ''' </summary>
    Private m_iCol_Qty As Integer
    Private m_iCol_Code As Integer
    Private m_iCol_Descr As Integer
    Private m_iCol_Name As Integer
    Private m_iCol_Price As Integer
    Private m_iCol_Total As Integer
    Private m_iCol_Image As Integer
    ''' <summary>
    ''' Created once per export and used by SetEXCELHardwareData to render a picture of each
    ''' element.
    ''' </summary>
    Private m_cExportImage As ExportImage
    ' ---------------
    '  PRpPRIETA'
    ' ---------------

    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            m_objPage = value
            ' Resume Next lets a late-bound lookup of a property the application lacks yield
            ' Nothing instead of throwing, so the second application property can be tried.
            On Error Resume Next
            Dim cBase = m_objPage.Application.ZIronCADApp
            If cBase Is Nothing Then
                cBase = m_objPage.Application.ZInovateApp
            End If
            ' When neither property returns an object, m_cIZBaseApp keeps its previous value,
            ' which is Nothing on first use.
            If cBase Is Nothing Then
                Exit Property
            Else
                m_cIZBaseApp = cBase
            End If
        End Set
    End Property

    Public Sub StartExportHWElements(ByVal cNode As UltraTreeNode)
        Dim strFile As String
        ' The suggested name is the page name plus "_HW.xlsx", with invalid characters replaced.
        ' It goes into the folder of the active document; an empty folder leaves just the bare
        ' file name.
        strFile = System.IO.Path.GetFileNameWithoutExtension(m_objPage.name)
        strFile = strFile + "_HW.xlsx"
        strFile = VerifyFileName(strFile)
        Dim strFolder As String
        strFolder = Path.GetDirectoryName(m_cIZBaseApp.ActiveDoc.Name)
        If strFolder <> "" Then strFolder = strFolder + "\"
        Dim strPath As String
        strPath = strFolder + strFile
        ' An empty string means the dialog was cancelled, and nothing is exported.
        Dim strXSLFile As String = SelectFileExcelToSave(strPath)
        If strXSLFile <> "" Then
            ' The price sheet has to be loaded before ExportToXLS, because every price lookup
            ' during list building reads m_cWorkSheetHWPrices.
            SetExcelWSheetPrices()
            ExportToXLS(strXSLFile, cNode)
        End If

    End Sub

    Private Sub ExportToXLS(ByVal strXSLFile As String, ByVal cMainNode As UltraTreeNode)
        Try
            Dim cSeedBOMfile As String = ""
            Dim cSeedBOMWorkbook As Excel.Workbook = Nothing
            Dim strFiles() As String
            ' The first file matching the seed pattern in the cabinet folder becomes the template;
            ' with no match a blank workbook is created instead.
            strFiles = Directory.GetFiles(Utils.GetCabinetFolder, "SeedBOMHWComponents.*")
            If strFiles.Length > 0 Then
                cSeedBOMfile = strFiles(0)
                'copio il file nella cartella temp
                Try
                    ' The seed is copied to the temp folder and loaded from the copy, so the
                    ' template file itself is never opened for the export.
                    Dim strTempFile As String = System.IO.Path.GetTempPath + "\" + System.IO.Path.GetFileName(cSeedBOMfile)
                    System.IO.File.Copy(cSeedBOMfile, strTempFile, True)
                    cSeedBOMWorkbook = Infragistics.Documents.Excel.Workbook.Load((strTempFile))
                    Dim strExtExcelFile As String
                    strExtExcelFile = System.IO.Path.GetExtension(strXSLFile)
                    ' The chosen file's extension is forced to match the seed's format. For
                    ' example, picking "list.xls" with an xlsx seed saves as "list.xlsx", so the
                    ' saved bytes and the extension agree.
                    Select Case cSeedBOMWorkbook.CurrentFormat
                        Case Excel.WorkbookFormat.Excel2007 'xlsx
                            If strExtExcelFile.ToLower <> ".xlsx" Then strXSLFile = System.IO.Path.ChangeExtension(strXSLFile, ".xlsx")
                        Case Excel.WorkbookFormat.Excel2007MacroEnabled 'xlsm
                            If strExtExcelFile.ToLower <> ".xlsm" Then strXSLFile = System.IO.Path.ChangeExtension(strXSLFile, ".xlsm")
                        Case Excel.WorkbookFormat.Excel97To2003 'xls
                            If strExtExcelFile.ToLower <> ".xls" Then strXSLFile = System.IO.Path.ChangeExtension(strXSLFile, ".xls")
                    End Select
                Catch ex As Exception
                    ' A seed that fails to copy or load is ignored, and the code falls through to
                    ' creating a new workbook.
                    cSeedBOMWorkbook = Nothing
                End Try
            End If

            Try
                Dim cWorkBook As Excel.Workbook = Nothing
                If cSeedBOMWorkbook Is Nothing Then
                    Dim strExtExcelFile As String
                    strExtExcelFile = Path.GetExtension(strXSLFile)
                    ' This match is case-sensitive. An extension such as ".XLSX", or any other
                    ' extension, leaves cWorkBook as Nothing, and the export ends without saving
                    ' or showing a message.
                    Select Case strExtExcelFile
                        Case ".xlsx"
                            cWorkBook = New Excel.Workbook(Excel.WorkbookFormat.Excel2007)
                        Case ".xlsm"
                            cWorkBook = New Excel.Workbook(Excel.WorkbookFormat.Excel2007MacroEnabled)
                        Case ".xls"
                            cWorkBook = New Excel.Workbook(Excel.WorkbookFormat.Excel97To2003)
                        Case Else
                    End Select
                Else
                    cWorkBook = cSeedBOMWorkbook
                End If
                If Not cWorkBook Is Nothing Then
                    ' R1C1 mode is on while writing, so the "=R..C.." strings built by
                    ' ExportHWComponents and SetEXCELHardwareData parse correctly. It is switched
                    ' back to A1 just before saving.
                    cWorkBook.CellReferenceMode = Excel.CellReferenceMode.R1C1
                    Dim cExcelSheetHW As Excel.Worksheet = Nothing
                    For i = 0 To cWorkBook.Worksheets.Count - 1
                        ' The hardware sheet is found by a case-insensitive name match, so a seed
                        ' that already has the sheet keeps its layout and placeholders; otherwise
                        ' the sheet is added empty.
                        If cWorkBook.Worksheets(i).Name.ToUpper = My.Resources.SN_EXCEL_HW_SHEETNAME.ToUpper Then
                            cExcelSheetHW = cWorkBook.Worksheets(i)
                            Exit For
                        End If
                    Next
                    If cExcelSheetHW Is Nothing Then
                        cExcelSheetHW = cWorkBook.Worksheets.Add(My.Resources.SN_EXCEL_HW_SHEETNAME)
                    End If

                    Dim bOK As Boolean = False
                    bOK = ExportHWComponents(cExcelSheetHW, cMainNode)
                    If bOK Then
                        cWorkBook.CellReferenceMode = Excel.CellReferenceMode.A1
                        cWorkBook.Save(strXSLFile)
                        ' Opens the saved file with whatever program the system associates with
                        ' its extension.
                        Process.Start(strXSLFile)
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("Error Saving the MSExcelFile:" & vbCrLf & ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            MessageBox.Show("Error Exporting the MSExcelFile:" & vbCrLf & ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True once rows are written, even if writing the total row fails, because that step
    ''' swallows its own errors. It returns False only when list building or writing throws, and the
    ''' caller then skips saving.
    ''' </summary>
    Private Function ExportHWComponents(ByVal cWorkSheet As Excel.Worksheet, ByVal cMainNode As UltraTreeNode) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Zero-based offsets from the start column: code 0, description 1, quantity 2, price
            ' 3, total 5, image 7. Formulas add 1 to convert them to R1C1 columns.
            m_iCol_Qty = 2
            m_iCol_Code = 0
            m_iCol_Descr = 1
            m_iCol_Name = 1
            m_iCol_Price = 3
            m_iCol_Total = 5
            m_iCol_Image = 7

            ' Defaults used when the sheet has no "startbom" cell.
            m_iStartRow = 5
            m_iStartCol = 1

            'REMPIO I dati del documento
            FillDocumentData(cWorkSheet)
            'RICERCO il punto di inizio
            GetEXCELStartCell(cWorkSheet, m_iStartCol, m_iStartRow)

            'se c'è inserisco i titoli 'Quantità - Codice - Descrizione - Prezzo - Totale
            SetExcelTitles(cWorkSheet, m_iStartCol, m_iStartRow)


            Dim iRowStart As Integer
            Dim strTotalFormula As String
            Dim iRowSubTotal As Integer
            ' After SetExcelTitles, m_iStartRow is the zero-based first data row. iRowStart is
            ' that same row in one-based R1C1 numbering.
            Dim iRow As Integer = m_iStartRow
            Dim iColumn As Integer = m_iStartCol
            iRowStart = iRow + 1
            iRowSubTotal = iRowStart

            Dim lstAllHardWare As New List(Of HWData)


            'Esporto i dati del primo nodo
            m_cExportImage = New ExportImage(m_cIZBaseApp)
            'qui inserisco i valori di hardware generale
            For i = 0 To cMainNode.Nodes.Count - 1
                Dim cChildNode As UltraTreeNode = cMainNode.Nodes(i)
                ' A CheckedState of 0 means unchecked, so unchecked branches and all their
                ' descendants are left out.
                If cChildNode.CheckedState = 0 Then Continue For
                If Not cChildNode.DataKey Is Nothing Then
                    Dim cData As Object = cChildNode.DataKey
                    Dim bIsActivePro As Boolean = Utils.IsPROActiveElement(cData.instanceshape)
                    ' Elements that Utils.IsPROActiveElement accepts are skipped at this top level
                    ' only; deeper levels are filtered by PopulateHardwareList.
                    If bIsActivePro Then Continue For
                    PopulateHardwareList(lstAllHardWare, cChildNode)
                End If

            Next
            If lstAllHardWare.Count > 0 Then
                ' iRow is passed ByRef and comes back as the zero-based row just after the last
                ' item.
                SetEXCELHardwareData(cWorkSheet, lstAllHardWare, iColumn, iRow, "")
                Dim strNameVer As String = Utils.GetNameVersion
                If strNameVer <> "" Then
                    ' The import file is written only when the version name ends with "POL".
                    If strNameVer.EndsWith("POL") Then ExportAKCFile(lstAllHardWare)
                End If
                lstAllHardWare.Clear()
                lstAllHardWare = Nothing
            End If

            ' Worked example: anchor at zero-based row 10 with three items. Items land on rows
            ' 11–13 and iRow returns as 14. iRowStart is 12, so the range is R12 to R15, which
            ' covers the items and the blank row 14. The total is written at zero-based row 15.
            ' With no items the range is R12:R12.
            strTotalFormula = "=SUM(R" & iRowStart & "C" & iColumn + m_iCol_Total + 1 & ": R" & iRow + 1 & "C" & iColumn + m_iCol_Total + 1 & ")"
            Try
                Dim iRowTotal As Integer
                ' One blank row is left between the last item and the total row.
                iRowTotal = iRow + 1
                cWorkSheet.Rows(iRowTotal).Cells(iColumn + m_iCol_Qty).Value = My.Resources.SN_TITLE_TOTAL
                cWorkSheet.Rows(iRowTotal).Cells(iColumn + m_iCol_Total).ApplyFormula(strTotalFormula)
                cWorkSheet.Rows(iRowTotal).Cells(iColumn + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                cWorkSheet.Rows(iRowTotal).Cells(iColumn + m_iCol_Total).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
            Catch ex As Exception
            End Try

            Cursor.Current = Cursors.Default
            Return True
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("Error Exporting the Hardware list:" & vbCrLf & ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans the top-left block of rows 0–40 and columns 0–20. Every cell whose text starts with
    ''' "$" is replaced by GetDocumentProperty's result, and unknown placeholders become empty
    ''' strings. Any error ends the scan quietly.
    ''' </summary>
    Private Sub FillDocumentData(ByVal cWorkSheet As Excel.Worksheet) 'CHANGES BECAUSE OF DOCUMENT PROPERTIES
        Try
            For i = 0 To 40
                For j = 0 To 20
                    If cWorkSheet.Rows(i).Cells(j).Value Is Nothing Then Continue For
                    If cWorkSheet.Rows(i).Cells(j).Value.ToString.StartsWith("$") Then
                        Dim strCode As String = cWorkSheet.Rows(i).Cells(j).Value.ToString
                        cWorkSheet.Rows(i).Cells(j).Value = GetDocumentProperty(strCode)

                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Searches the same 41×21 block row by row for a cell reading "startbom", ignoring case. The
    ''' first hit sets the ByRef start row and column; with no hit the defaults are kept.
    ''' </summary>
    Private Sub GetEXCELStartCell(ByVal cWorkSheet As Excel.Worksheet, ByRef iStartCol As Integer, ByRef iStartRow As Integer)
        Try
            For i = 0 To 40
                For j = 0 To 20
                    If cWorkSheet.Rows(i).Cells(j).Value Is Nothing Then Continue For
                    Select Case cWorkSheet.Rows(i).Cells(j).Value.ToString.ToLower
                        Case "startbom"
                            iStartRow = i
                            iStartCol = j
                            Exit Sub
                    End Select
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' iRow is ByRef: titles go on the given row, then it is advanced by one so the caller's next
    ''' row is the first data row.
    ''' </summary>
    Private Sub SetExcelTitles(ByVal cWorkSheet As Excel.Worksheet, ByVal iStartCol As Integer, ByRef iRow As Integer)
        Dim cWorkBook As Excel.Workbook
        cWorkBook = cWorkSheet.Workbook

        Dim iSizeFont As Integer
        'qui devo vedere come eseguire il cambio di codice in quantità +  sempre di input
        iSizeFont = cWorkBook.Styles.NormalStyle.StyleFormat.Font.Height
        'devo mettere la logica di codice dice, qty etc.
        cWorkSheet.Rows(iRow).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        ' The title row is bold and 20 font-height units larger than the workbook's normal style.
        cWorkSheet.Rows(iRow).CellFormat.Font.Height = iSizeFont + 20

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = My.Resources.SN_TITLE_QTY
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = My.Resources.SN_TITLE_CODE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = My.Resources.SN_TITLE_DESCR
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = My.Resources.SN_TITLE_PRICE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).Value = My.Resources.SN_TITLE_TOTAL
        iRow = iRow + 1
    End Sub

    ''' <summary>
    ''' Walks the children of a checked node. Drawer and door children, and non-parametric children
    ''' of a cabinet, are recursed into. Hardware assemblies and parametric hardware become list
    ''' rows. Children matching none of these tests are ignored. The test order matters: a node
    ''' whose parent is a drawer assembly is recursed even if it is itself hardware.
    ''' </summary>
    Private Sub PopulateHardwareList(ByVal cHWList As List(Of HWData), ByVal cCabNode As UltraTreeNode)
        For i = 0 To cCabNode.Nodes.Count - 1
            Dim cChildNode As UltraTreeNode = cCabNode.Nodes(i)
            If cChildNode.CheckedState = 0 Then Continue For
            Dim cData As Object = cChildNode.DataKey
            If cData Is Nothing Then Continue For
            If Utils.IsDrawersAssembly(cData.parent.instanceshape) Then 'è quello del drawer
                PopulateHardwareList(cHWList, cChildNode)
            ElseIf Utils.IsDoorsAssembly(cData.parent.instanceshape) Then
                PopulateHardwareList(cHWList, cChildNode)
            ElseIf Utils.IsAssemblyHW(cData.instanceshape) Then
                ' For a compound shape the parent's data is used, so the row describes the
                ' enclosing element.
                If cData.instanceshape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    cData = cData.parent
                End If
                Dim cIZHWElm As IZElement = Utils.XFormTShapeToIZElement(cData)
                PopulateHWList(cIZHWElm, cHWList)
            ElseIf Utils.IsAssemblyCabinet(cData.parent.instanceshape) Then
                If Utils.IsAssemblyParametricHW(cData.instanceshape) Then
                    Dim cIZHWElmParent As IZElement = Utils.XFormTShapeToIZElement(cData)
                    PopulateHWParamList(cIZHWElmParent, cHWList)
                Else
                    PopulateHardwareList(cHWList, cChildNode)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' If the assembly is not expanded in the BOM it becomes a single row through
    ''' PopulateHWListAssAsPart. Otherwise each child is examined: parts and collapsed
    ''' sub-assemblies become rows, and expanded sub-assemblies are recursed into.
    ''' </summary>
    Private Sub PopulateHWList(ByVal cIZHWElmParent As IZElement, ByVal cHWList As List(Of HWData))
        Dim cIZHWAssembly As IZAssembly = cIZHWElmParent
        Dim bIncludedinBOM As Boolean = False
        Dim bState As Object = cIZHWAssembly.GetExpansionStateInBOM(bIncludedinBOM)
        If bState = False Then
            PopulateHWListAssAsPart(cIZHWElmParent, cHWList)
        Else
            'se qua entro ci sono solo gli elementi del componente visto che non e' un part
            Dim cChildNodes As Object = cIZHWElmParent.GetChildren

            For i As Integer = 0 To cChildNodes.length - 1
                Dim cChildIZElm As IZElement = Nothing
                cChildIZElm = cChildNodes(i)
                Dim strCode As String = ""
                Dim strDesCR As String = ""
                Dim iQty As Integer = 1
                Dim dbl As Double = 0.0
                Dim bIncluded As Boolean = True
                ' Reset for each child so parts, which never query an expansion state, are always
                ' treated as leaves and counted.
                bState = False
                If cChildIZElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cIZHWAssembly = cChildIZElm
                    strCode = cIZHWAssembly.BOMPartNumber
                    strDesCR = cIZHWAssembly.BOMDescription
                    If cIZHWAssembly.UseUserSetBOMQuantity Then iQty = cIZHWAssembly.UserSetBOMQuantity
                    bIncluded = cIZHWAssembly.IncludedInBOM
                    bIncludedinBOM = False
                    bState = cIZHWAssembly.GetExpansionStateInBOM(bIncludedinBOM)
                Else
                    Dim cIZHWPart As IZPart = cChildIZElm
                    strCode = cIZHWPart.BOMPartNumber
                    strDesCR = cIZHWPart.BOMDescription
                    If cIZHWPart.UseUserSetBOMQuantity Then iQty = cIZHWPart.UserSetBOMQuantity

                    bIncluded = cIZHWPart.IncludedInBOM
                End If
                If bState = False Then
                    Dim iIndex As Integer = -1
                    ' The element's own quantity is multiplied by every ancestor's user-set
                    ' quantity. For example, 2 per sub-assembly inside an assembly set to 3 gives
                    ' 6.
                    iQty = iQty * GetParentQty(cChildIZElm)
                    ' Rows are merged by exact part code. A repeated code only adds to the
                    ' quantity, and the first row's description, price and element are kept.
                    For j = 0 To cHWList.Count - 1
                        Dim cPLData As HWData
                        cPLData = cHWList.Item(j)
                        If strCode <> "" Then
                            If cPLData.Code = strCode Then
                                iIndex = j
                                Exit For
                            End If
                        End If
                    Next
                    If iIndex >= 0 Then
                        cHWList.Item(iIndex).Quantity = cHWList.Item(iIndex).Quantity + iQty
                    Else
                        ' Children with an empty part code are never added.
                        If strCode <> "" Then
                            ' The price sheet is checked first. Val reads the leading number, so
                            ' "12.50" gives 12.5, while an empty result or a code that is not
                            ' found gives 0.
                            dbl = Val(GetHWPriceFromExcelSheet(strCode))
                            If dbl = 0 Then
                                'CHIEDO di fare la ricerca nel documento del prezzo
                                Dim cZCPM As IZCustomPropMgr = cChildIZElm(True)
                                Try
                                    Dim strPrice As String = cZCPM.GetValueByName("GARDENIA_PRICE")
                                    If strPrice <> "" Then
                                        ' If the sheet has no price, the element's price custom
                                        ' property is used, with a decimal comma turned into a dot
                                        ' so Val reads it. A missing property leaves the price at
                                        ' 0.
                                        dbl = Val(strPrice.Replace(",", "."))
                                    End If
                                Catch ex As Exception

                                End Try

                            End If
                            Dim cHWData As New HWData(cChildIZElm, iQty, strCode, strDesCR, cChildIZElm.Name, dbl)
                            cHWList.Add(cHWData)
                        End If

                    End If
                End If

                If cChildIZElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    If bState = True Then
                        PopulateHWList(cChildIZElm, cHWList)
                    End If
                End If


            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds a collapsed assembly as one row, using the same code merging, ancestor quantity
    ''' multiplication and price fallback as PopulateHWList uses for its children.
    ''' </summary>
    Private Sub PopulateHWListAssAsPart(ByVal cIZHWElm As IZElement, ByVal cHWList As List(Of HWData))
        ' se Assembly è un part lo mostro così
        Dim strCode As String = ""
        Dim strDesCR As String = ""
        Dim iQty As Integer = 1
        Dim dbl As Double = 0.0
        Dim bIncluded As Boolean = True
        Dim cIZHWAssembly As IZAssembly
        cIZHWAssembly = cIZHWElm
        strCode = cIZHWAssembly.BOMPartNumber
        strDesCR = cIZHWAssembly.BOMDescription
        If cIZHWAssembly.UseUserSetBOMQuantity Then iQty = cIZHWAssembly.UserSetBOMQuantity
        bIncluded = cIZHWAssembly.IncludedInBOM
        Dim iIndex As Integer = -1
        iQty = iQty * GetParentQty(cIZHWElm)
        For j = 0 To cHWList.Count - 1
            Dim cPLData As HWData
            cPLData = cHWList.Item(j)
            If strCode <> "" Then
                If cPLData.Code = strCode Then
                    iIndex = j
                    Exit For
                End If
            End If
        Next
        If iIndex >= 0 Then
            cHWList.Item(iIndex).Quantity = cHWList.Item(iIndex).Quantity + iQty
        Else
            If strCode <> "" Then
                dbl = Val(GetHWPriceFromExcelSheet(strCode))
                If dbl = 0 Then
                    'CHIEDO di fare la ricerca nel documento del prezzo
                    Dim cZCPM As IZCustomPropMgr = cIZHWElm(True)
                    Try
                        Dim strPrice As String = cZCPM.GetValueByName("GARDENIA_PRICE")
                        If strPrice <> "" Then
                            dbl = Val(strPrice.Replace(",", "."))
                        End If
                    Catch ex As Exception

                    End Try

                End If
                Dim cHWData As New HWData(cIZHWElm, iQty, strCode, strDesCR, cIZHWElm.Name, dbl)
                cHWList.Add(cHWData)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Walks up GetParent, multiplying each ancestor's user-set BOM quantity, and ends at the top.
    ''' A parent that cannot be cast to an assembly, or a GetParent that throws, ends the walk with
    ''' the product so far. Ancestors without a user-set quantity count as 1.
    ''' </summary>
    Private Function GetParentQty(ByVal cIZelm As IZElement) As Integer
        Dim iQty As Integer = 1
        Dim cCurElm As IZElement = cIZelm
        Do
            Try
                cCurElm = cCurElm.GetParent
                If cCurElm IsNot Nothing Then
                    Dim cIZAssembly As IZAssembly = cCurElm
                    If cIZAssembly.UseUserSetBOMQuantity Then iQty = iQty * cIZAssembly.UserSetBOMQuantity
                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop Until cCurElm Is Nothing


        Return iQty

    End Function

    ''' <summary>
    ''' Adds a parametric hardware element as one row, merged by code. Its quantity is not
    ''' multiplied by ancestor quantities. A non-assembly element keeps an empty code and is
    ''' therefore never added.
    ''' </summary>
    Private Sub PopulateHWParamList(ByVal cIZHWElm As IZElement, ByVal cHWList As List(Of HWData))

        Dim strCode As String = ""
        Dim strDesCR As String = ""
        Dim iQty As Integer = 1
        Dim dbl As Double = 0.0
        Dim bIncluded As Boolean = True
        Dim cIZHWAssembly As IZAssembly
        Dim bIncludedinBOM As Boolean
        If cIZHWElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            cIZHWAssembly = cIZHWElm
            strCode = cIZHWAssembly.BOMPartNumber
            strDesCR = cIZHWAssembly.BOMDescription
            If cIZHWAssembly.UseUserSetBOMQuantity Then iQty = cIZHWAssembly.UserSetBOMQuantity
            bIncluded = cIZHWAssembly.IncludedInBOM
            bIncludedinBOM = False
        End If
        Dim iIndex As Integer = -1
        For j = 0 To cHWList.Count - 1
            Dim cPLData As HWData
            cPLData = cHWList.Item(j)
            If strCode <> "" Then
                If cPLData.Code = strCode Then
                    iIndex = j
                    Exit For
                End If
            End If
        Next
        If iIndex >= 0 Then
            cHWList.Item(iIndex).Quantity = cHWList.Item(iIndex).Quantity + iQty
        Else
            If strCode <> "" Then
                dbl = Val(GetHWPriceFromExcelSheet(strCode))
                If dbl = 0 Then
                    'CHIEDO di fare la ricerca nel documento del prezzo
                    Dim cZCPM As IZCustomPropMgr = cIZHWElm(True)
                    Try
                        Dim strPrice As String = cZCPM.GetValueByName("GARDENIA_PRICE")
                        If strPrice <> "" Then
                            dbl = Val(strPrice.Replace(",", "."))
                        End If
                    Catch ex As Exception

                    End Try

                End If
                Dim cHWData As New HWData(cIZHWElm, iQty, strCode, strDesCR, cIZHWElm.Name, dbl)
                cHWList.Add(cHWData)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes one row per list item starting at iRow, which is ByRef and ends one past the last
    ''' item. strSubCabinetName is not read.
    ''' </summary>
    Private Sub SetEXCELHardwareData(ByVal cWorkSheet As Excel.Worksheet, ByVal cHWList As List(Of HWData), ByVal iStartCol As Integer, ByRef iRow As Integer, ByVal strSubCabinetName As String)
        Dim strTmp As String = ""
        For i = 0 To cHWList.Count - 1
            Dim cHW As HWData = cHWList.Item(i)
            Dim strDesCr As String = cHW.Description
            If strDesCr = "" Then strDesCr = cHW.Name
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = cHW.Quantity
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = cHW.Code
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = strDesCr
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = cHW.Price
            ' VB turns this into numeric addition, giving iRow + 1, the one-based row number. At
            ' zero-based row 11 the formula reads "=R12C5* R12C3" with the start column at 1.
            Dim cFRMPrice As String = iRow + 1.ToString
            Dim strFormula As String = "=R" & cFRMPrice & "C" & (iStartCol + m_iCol_Price + 1).ToString & "* R" & cFRMPrice & "C" & (iStartCol + m_iCol_Qty + 1).ToString
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strFormula)

            ' Pictures are on unless the saved setting is turned off; the default passed here is
            ' 1.
            If GetSetting("JalsarioEng-BOM", "Dialog", "ExportPictures", 1) Then
                cWorkSheet.Rows(iRow).Height = 900
                ' Pictures are requested at 600×500 and anchored in the single image cell, from
                ' its top-left to its bottom-right corner. An empty path means no picture was
                ' produced, and the row keeps its taller height.
                Dim strImage As String = m_cExportImage.ExportImageOfElement(cHWList.Item(i).HWElement, 600, 500, False)
                If strImage <> "" Then
                    Dim image As System.Drawing.Image = ExportImage.LoadImage(strImage)
                    Dim imgWorksheet As Excel.WorksheetImage = New Excel.WorksheetImage(image)
                    Dim celPicture As Excel.WorksheetCell = cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Image)
                    Dim celPictureEnd As Excel.WorksheetCell = cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Image)
                    imgWorksheet.TopLeftCornerCell = celPicture
                    imgWorksheet.TopLeftCornerPosition = New System.Drawing.PointF(0.0F, 0.0F)
                    imgWorksheet.BottomRightCornerCell = celPictureEnd
                    imgWorksheet.BottomRightCornerPosition = New System.Drawing.PointF(100.0F, 100.0F)
                    cWorkSheet.Shapes.Add(imgWorksheet)

                End If
            End If

            iRow = iRow + 1
        Next
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string on cancel. The suggested path's folder is used
    ''' as the start folder when one is given.
    ''' </summary>
    Private Function SelectFileExcelToSave(ByVal strSuggestedFile As String) As String
        Dim cSDialog As New SaveFileDialog
        cSDialog.FileName = strSuggestedFile
        If strSuggestedFile <> "" Then
            cSDialog.RestoreDirectory = False
            cSDialog.InitialDirectory = System.IO.Path.GetDirectoryName(strSuggestedFile)
        Else
            cSDialog.RestoreDirectory = True
        End If
        cSDialog.Title = "Jalsario Hardware BOM - Select XLS file to save"
        cSDialog.Filter = "All Excel Files (*.xlsx; *.xls; *.xlsm)|*.xlsx;*.xls;*.xlsm|Excel 2007-2010 Files(*.xlsx)|*.xlsx|Excel 97-2003 Files(*.xls)|*.xls|Excel Macro Files(*.xlsm)|*.xlsm"
        If cSDialog.ShowDialog() = DialogResult.OK Then
            Return cSDialog.FileName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Replaces each character that is not allowed in a file name with "_". For example, "A:B?"
    ''' becomes "A_B_".
    ''' </summary>
    Private Function VerifyFileName(ByVal strName As String) As String
        Dim strOutName As String = strName
        Dim aInvalidChars As Char() = System.IO.Path.GetInvalidFileNameChars
        For i = 0 To aInvalidChars.Length - 1
            strOutName = strOutName.Replace(aInvalidChars(i), "_")
        Next
        Return strOutName
    End Function

    Private Sub SetExcelWSheetPrices()
        ' Cleared first so a price list from an earlier export is not reused when the file is now
        ' missing or unreadable.
        m_cWorkSheetHWPrices = Nothing
        Dim strLibDir As String = Utils.GetLibraryFolder()
        If strLibDir <> "" Then
            If Not (strLibDir.EndsWith("\")) Then
                strLibDir = strLibDir + "\"
            End If
            strLibDir = strLibDir + "Hardware" + "\"
            If File.Exists(strLibDir + "HWCList.xlsx") Then
                Dim cWorkBook As Excel.Workbook = Nothing
                Try
                    ' Opened with FileShare.ReadWrite, so the list can still be read while another
                    ' program has it open; load errors leave no price sheet.
                    Using fs As New FileStream(strLibDir + "HWCList.xlsx", FileMode.Open, System.IO.FileAccess.Read, FileShare.ReadWrite)
                        cWorkBook = Excel.Workbook.Load(fs)
                    End Using
                Catch ex As Exception

                End Try

                If cWorkBook IsNot Nothing Then
                    m_cWorkSheetHWPrices = cWorkBook.Worksheets(0)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans column 0 from row 1 for a code matching the part number after trimming, ignoring case,
    ''' and returns the next column's value with comma decimals turned into dots. Any error,
    ''' including a missing sheet or an empty price cell, returns "".
    ''' </summary>
    Private Function GetHWPriceFromExcelSheet(ByVal strPN As String) As String
        'Ricerco il CODICE SplitCode
        Dim strPriceOK As String = ""
        Dim strPrice As String = ""
        Try

            Dim iCount As Integer = 0
            Dim iRow As Integer = 1
            Dim strSplit As String = ""
            Dim iCol As Object = 0
            strSplit = ""
            ' Non-empty cells reset the empty counter, so scanning stops after 100 consecutive
            ' empty cells. With codes in rows 1–50, the scan stops near row 150.
            Do
                Dim cCel = m_cWorkSheetHWPrices.Rows(iRow).Cells(iCol).Value
                If cCel Is Nothing Then
                    iCount = iCount + 1
                Else
                    Dim strT As String = cCel.ToString
                    If strT.Trim.ToUpper = strPN.Trim.ToUpper Then
                        Dim cCelB = m_cWorkSheetHWPrices.Rows(iRow).Cells(iCol + 1).Value
                        strPrice = cCelB.ToString.Replace(",", ".")
                        Exit Do
                    Else
                        iCount = 0
                    End If
                End If
                If iCount > 100 Then
                    Return strPriceOK
                End If
                iRow = iRow + 1
            Loop Until iCount >= 100

        Catch ex As Exception

        End Try
        strPriceOK = strPrice
        Return strPriceOK
    End Function

    ''' <summary>
    ''' Maps an exact-case placeholder such as "$Title" to a custom document property read through
    ''' the manager's default member. Any other text, including "$title", returns "".
    ''' </summary>
    Private Function GetDocumentProperty(ByVal strProperty As String) As String
        Dim cIZDoc As IZDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZCustomDocProp As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr
        Dim strValue As String = ""
        Select Case strProperty
            Case "$Title"
                strValue = cIZCustomDocProp("GARDENIATitle")
            Case "$Project"
                strValue = cIZCustomDocProp("GARDENIAProject")
            Case "$Revision"
                strValue = cIZCustomDocProp("GARDENIARevision")
            Case "$Version"
                strValue = cIZCustomDocProp("GARDENIAVersion")
            Case "$Author"
                strValue = cIZCustomDocProp("GARDENIAAuthor")
            Case "$State"
                strValue = cIZCustomDocProp("GARDENIAState")
            Case "$Date"
                strValue = cIZCustomDocProp("GARDENIADate")
            Case "$Description"
                strValue = cIZCustomDocProp("GARDENIADescription")
            Case "$CodeProduction"
                strValue = cIZCustomDocProp("GARDENIACodeProduction")
            Case "$CodeClient"
                strValue = cIZCustomDocProp("GARDENIACodeClient")
            Case "$Client"
                strValue = cIZCustomDocProp("GARDENIAClient")

            Case Else
        End Select

        Return strValue
    End Function

    ''' <summary>
    ''' Writes one line per list item in the form index;description;quantity;unit;category. The
    ''' first, fourth and fifth values come from element custom properties and are left empty when
    ''' missing. The file goes to a fixed import folder, created if needed, is overwritten each
    ''' time, and any error skips it silently.
    ''' </summary>
    Private Sub ExportAKCFile(ByVal cHWList As List(Of HWData))
        Try
            Dim strFile As String
            strFile = System.IO.Path.GetFileNameWithoutExtension(m_objPage.name)
            strFile = strFile + ".csv.akc"
            strFile = VerifyFileName(strFile)
            Dim strFolder As String = "C:\Formatyzacja 5\Import\"
            If Not Directory.Exists(strFolder) Then Directory.CreateDirectory(strFolder)
            Dim strPath As String
            strPath = strFolder + strFile
            Using oFs As New StreamWriter(strPath, False, System.Text.Encoding.UTF8)
                For i = 0 To cHWList.Count - 1
                    Dim cData As HWData = cHWList(i)
                    Dim cIZSubElm As IZElement = cData.HWElement
                    Dim cIZCPM As IZCustomPropMgr = cIZSubElm(True)
                    Dim strIndeks As String = ""
                    Dim strOpis As String = cData.Description
                    Dim iIlosc As Integer = cData.Quantity
                    Dim strJM As String = ""
                    Dim strKategoria As String = ""
                    Try
                        strIndeks = cIZCPM.GetValueByName("INDEKS")
                    Catch ex As Exception

                    End Try
                    Try
                        strJM = cIZCPM.GetValueByName("JM")
                    Catch ex As Exception

                    End Try
                    Try
                        strKategoria = cIZCPM.GetValueByName("GRUPA")
                    Catch ex As Exception

                    End Try
                    oFs.WriteLine(strIndeks & ";" & strOpis & ";" & iIlosc & ";" & strJM & ";" & strKategoria)
                Next
            End Using


        Catch ex As Exception
        End Try
    End Sub


    ' ---------------
    '  INNER CLASS
    ' ---------------

    Private Class HWData
        ''' <summary>
        ''' One output row: a quantity that grows as duplicate codes are merged, a unit price, BOM
        ''' code, description, name, and the element used for pictures and the import file's
        ''' properties.
        ''' </summary>
        Private m_iQty As Integer
        Private m_dblPrice As Double
        Private m_strCode As String
        Private m_strDescr As String
        Private m_strName As String
        Private m_cIZElm As IZElement

        Public Property HWElement() As IZElement
            Get
                Return m_cIZElm
            End Get
            Set(value As IZElement)
                m_cIZElm = value
            End Set
        End Property

        Public Property Quantity() As Integer
            Get
                Return m_iQty
            End Get
            Set(value As Integer)
                m_iQty = value
            End Set
        End Property

        Public Property Price() As Double
            Get
                Return m_dblPrice
            End Get
            Set(value As Double)
                m_dblPrice = value
            End Set
        End Property


        Public Property Code() As String
            Get
                Return m_strCode
            End Get
            Set(value As String)
                m_strCode = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_strDescr
            End Get
            Set(value As String)
                m_strDescr = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_strName
            End Get
            Set(value As String)
                m_strName = value
            End Set
        End Property

        Public Sub New(ByVal cIZElm As IZElement, ByVal iQty As Integer, ByVal strCode As String, ByVal strDescr As String, ByVal strName As String, ByVal dblPrice As Double)
            m_cIZElm = cIZElm
            m_iQty = iQty
            m_dblPrice = dblPrice
            m_strCode = strCode
            m_strDescr = strDescr
            m_strName = strName
        End Sub

    End Class

End Class
