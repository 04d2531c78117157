' Exports a cabinet bill of materials from a checked tree of model shapes into an Excel worksheet,
' then opens the saved file. StartExportBOMCabinets picks the target file and loads the hardware
' and material price lists. It then hands the tree to SaveBOMAsExcel, which prepares a workbook
' either from a seed or from scratch. SaveBOMCabinetsAsExcel walks the tree and writes one block
' per cabinet through the cabinet, children, hardware and panel writers. These writers share a
' column layout held in fields and advance a row index passed ByRef. Price sheets and per-material
' totals live in class fields that each export reloads or recreates.
Imports CydeZo.Utils
Imports OKEPannello
Imports DordaTra
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Documents.Excel
Imports System.IO
Imports System.Math
''' <summary>
''' ICPage must be assigned before StartExportBOMCabinets runs, because the export reads the page
''' name and the base application's active document through the fields that ICPage sets. One
''' instance can run several exports, since each run reloads the price sheets and recreates the
''' totals lists.
''' </summary>
Public Class ExportBOMCabinets

    ''' <summary>
    ''' Late-bound page object. Its name becomes the suggested file name, and its Application gives
    ''' access to the base application stored in m_cIZBaseApp. Through that application the export
    ''' reaches the active document's folder and the custom document properties used for template
    ''' tokens.
    ''' </summary>
    Private m_objPage As Object

    'IronCAD
    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

    ''' <summary>
    ''' First worksheets of the hardware and material price lists, loaded by SetExcelWSheetPrices.
    ''' Each is Nothing when its file is missing or fails to load. The lookups then return an empty
    ''' string, which Val turns into a zero price, so the writers fall back to the prices carried by
    ''' the model.
    ''' </summary>
    Private m_cWorkSheetHWPrices As Worksheet
    Private m_cWorkSheetMaterialPrices As Worksheet

    '***VARIABILI PER IL FOGLIO EXCEL
    Dim m_iStartRow As Integer
    ''' <summary>
    ''' Zero-based sheet row and column of the BOM header. They default to 5 and 1 and are moved to
    ''' the startbom marker when the sheet has one. Every m_iCol_ field is an offset added to the
    ''' start column, so moving the marker shifts the whole table.
    ''' </summary>
    Dim m_iStartCol As Integer
    ''' <summary>
    ''' Column offsets from the start column. They are zero-based for Cells() and raised by one
    ''' inside R1C1 formula strings. With the defaults and start column 1, Qty sits in zero-based
    ''' sheet column 5, referenced as C6, and Total in column 6, referenced as C7. The summary
    ''' sections after the grand total reuse these same columns under their own headings.
    ''' </summary>
    Dim m_iCol_Type As Integer
    Dim m_iCol_Qty As Integer
    Dim m_iCol_Code As Integer
    Dim m_iCol_Descr As Integer
    Dim m_iCol_Material As Integer
    Dim m_iCol_L As Integer
    Dim m_iCol_H As Integer
    Dim m_iCol_S As Integer
    Dim m_iCol_BorderMat1 As Integer
    Dim m_iCol_BorderMat2 As Integer
    Dim m_iCol_BorderMat3 As Integer
    Dim m_iCol_BorderMat4 As Integer
    Dim m_iCol_Price As Integer
    Dim m_iCol_Total As Integer
    Dim m_iCol_TotalCab As Integer
    Dim m_iCol_BorderPrice1 As Integer
    Dim m_iCol_BorderPrice2 As Integer
    Dim m_iCol_BorderPrice3 As Integer
    Dim m_iCol_BorderPrice4 As Integer
    Dim m_iCol_Area As Integer

    ''' <summary>
    ''' Per-material area totals and border length totals. They are recreated at the start of each
    ''' SaveBOMCabinetsAsExcel and filled by every panel writer as its row is written. They are
    ''' printed in the three summary sections below the grand total.
    ''' </summary>
    Private m_cListByMaterial As PanelsByMaterial
    Private m_cListMatBorders As BordersByMaterial

    ''' <summary>
    ''' Stores the page and resolves the base application from it. On Error Resume Next turns a
    ''' failing accessor into a Nothing result, so the second accessor is tried when the first fails
    ''' or returns Nothing. When both fail, the property exits and m_cIZBaseApp keeps whatever value
    ''' it had before.
    ''' </summary>
    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            Dim objPage As Object
            objPage = value
            m_objPage = objPage
            'Interessa sempre il BASEAPP di IRONCAD perchè viene passato anche per OKEBUILDER --> Mantengo comunque ZBASE di INOVATE per retrocompatibilità
            'Recupera l'app
            On Error Resume Next
            Dim cBaseApp As Object
            cBaseApp = objPage.Application.ZIronCADApp()
            If (cBaseApp Is Nothing) Then cBaseApp = objPage.Application.ZInovateApp()
            If cBaseApp Is Nothing Then Exit Property

            m_cIZBaseApp = cBaseApp
        End Set
    End Property

    ''' <summary>
    ''' Entry point for one export. The page name is turned into the suggested file name and placed
    ''' in the active document's folder; a cancelled dialog ends the run with nothing written. The
    ''' price sheets are loaded before SaveBOMAsExcel because every panel and hardware row looks up
    ''' its price in them while it is written.
    ''' </summary>
    Public Sub StartExportBOMCabinets(cNode As UltraTreeNode)
        Dim strXLSFileName As String
        Dim strExcelColdFilePath As String
        Dim strPageName As String
        Dim strPath As String
        Dim strSuggestedFileName As String
        Dim strSelectedFileName As String

        'VERIFICA IL NOME DELLA PAGINA
        '----------------------------------------------------------------------------------
        strPageName = m_objPage.name
        strXLSFileName = strPageName
        ' String.Replace is case-sensitive and affects every occurrence, so a page named
        ' Kitchen.ics gives Kitchen.xlsx. A name without .ics keeps its text unchanged before
        ' invalid characters are replaced.
        strXLSFileName = strXLSFileName.Replace(".ics", ".xlsx")

        strXLSFileName = VerifyFileName(strXLSFileName)
        '----------------------------------------------------------------------------------

        'VERIFICA LA CARTELLA DA USARE
        '----------------------------------------------------------------------------------
        strExcelColdFilePath = Path.GetDirectoryName(m_cIZBaseApp.ActiveDoc.Name)
        ' GetDirectoryName returns an empty string when the document name has no folder part. In
        ' that case no separator is appended, and the suggestion is the bare file name.
        If strExcelColdFilePath <> "" Then strExcelColdFilePath = strExcelColdFilePath & "\"

        strPath = strExcelColdFilePath

        strSuggestedFileName = strPath & strXLSFileName
        '----------------------------------------------------------------------------------

        'SUGGERISCE LA CARTELLA PER IL SALVATAGGIO
        strSelectedFileName = SelectFileExcelToSave(strSuggestedFileName)
        ' An empty string means the dialog was cancelled, so neither the price sheets nor the
        ' workbook are touched.
        If strSelectedFileName <> "" Then
            SetExcelWSheetPrices()
            SaveBOMAsExcel(strSelectedFileName, cNode)
        End If

    End Sub

    ''' <summary>
    ''' Writes the BOM into a copy of the seed workbook when one exists, otherwise into a new
    ''' workbook whose format follows the chosen extension. Errors are shown to the user, except
    ''' a seed that fails to load, which is dropped silently.
    ''' </summary>
    Private Sub SaveBOMAsExcel(strXSLFile As String, cMainNode As UltraTreeNode)
        Try

            '***VERIFICA SE ESISTE UN PROTOTIPO
            Dim strExcelPrototypeFile As String = ""
            Dim cWorkBook As Workbook = Nothing
            'Cerca se esiste un prototipo di file
            Dim aPrototipes() As String = Directory.GetFiles(GetCabinetFolder(), "SeedBOMCabinet.*")

            ' Only the first match of SeedBOMCabinet.* in the cabinet folder is used, in whatever
            ' order GetFiles returns the names. When there is no match, cWorkBook stays Nothing
            ' and a new workbook is created below.
            If aPrototipes.Length > 0 Then
                strExcelPrototypeFile = aPrototipes(0)

                'Tenta la Apertura
                Try

                    ' The seed is copied to the temp folder and loaded from that copy. The seed
                    ' file itself is therefore never opened for writing, and the result is saved
                    ' to the user's chosen path instead. The copy overwrites any earlier temp copy
                    ' with the same name.
                    Dim strTempFileFullName = Path.GetTempPath() & "\" & Path.GetFileName(strExcelPrototypeFile)
                    'COPIA IL FILE
                    IO.File.Copy(strExcelPrototypeFile, strTempFileFullName, True)
                    ' If copying or loading fails, the catch below clears cWorkBook. The chosen
                    ' extension is then left as the user typed it, and the workbook is created
                    ' from that extension instead.
                    cWorkBook = Workbook.Load(strTempFileFullName)

                    'Aggiusta l'estensione del documento finale
                    Dim strRequestedExcelFileExt = IO.Path.GetExtension(strXSLFile)

                    ' The output extension is forced to match the seed's format so the saved file
                    ' opens as the right type. For example, a chosen Report.xls with an Excel2007
                    ' seed is saved as Report.xlsx. Any other format leaves the chosen name as it
                    ' is.
                    Select Case (cWorkBook.CurrentFormat)
                        Case WorkbookFormat.Excel2007
                            'Deve essere salvato in formato xlsx
                            If strRequestedExcelFileExt.ToLower <> ".xlsx" Then
                                strXSLFile = IO.Path.ChangeExtension(strXSLFile, ".xlsx")
                            End If

                        Case WorkbookFormat.Excel2007MacroEnabled

                            'Deve essere salvato in formato xlsm
                            If strRequestedExcelFileExt.ToLower <> ".xlsm" Then
                                strXSLFile = IO.Path.ChangeExtension(strXSLFile, ".xlsm")
                            End If

                        Case WorkbookFormat.Excel97To2003

                            'Deve essere salvato in formato xls
                            If strRequestedExcelFileExt.ToLower <> ".xls" Then
                                strXSLFile = IO.Path.ChangeExtension(strXSLFile, ".xls")
                            End If
                    End Select

                Catch ex As Exception
                    'Pulisce il Prototipo
                    cWorkBook = Nothing
                End Try
            End If

            'Prova a creare un'apertura
            Try
                Dim cWorkBookToUse As Workbook = Nothing
                ' Without a usable seed, the workbook format follows the chosen extension. Select
                ' Case compares exactly, so only lowercase .xlsx, .xlsm and .xls create a
                ' workbook. With any other extension, cWorkBookToUse stays Nothing, and nothing is
                ' saved or reported.
                If cWorkBook Is Nothing Then
                    Dim strExcelFileExt = System.IO.Path.GetExtension(strXSLFile)

                    Select Case strExcelFileExt
                        Case ".xlsx"
                            cWorkBookToUse = New Workbook(WorkbookFormat.Excel2007)
                        Case ".xlsm"
                            cWorkBookToUse = New Workbook(WorkbookFormat.Excel2007MacroEnabled)
                        Case ".xls"
                            cWorkBookToUse = New Workbook(WorkbookFormat.Excel97To2003)
                    End Select
                Else
                    cWorkBookToUse = cWorkBook
                End If

                If cWorkBookToUse Is Nothing = False Then

                    ' R1C1 mode lets the writers build formulas from row and column numbers, such
                    ' as =R7C20* R7C6, without converting indexes to column letters. It must be
                    ' set before any ApplyFormula call in the writers.
                    cWorkBookToUse.CellReferenceMode = CellReferenceMode.R1C1

                    'trova la sheet
                    Dim cWorkSheet As Worksheet = Nothing
                    ' The BOM sheet is found by a case-insensitive name match, so a seed can carry
                    ' a prepared sheet with its own layout and placeholders. When no sheet has
                    ' that name, one is added.
                    For idxWsh As Integer = 0 To cWorkBookToUse.Worksheets.Count - 1
                        If cWorkBookToUse.Worksheets(idxWsh).Name.ToUpper = My.Resources.SN_EXCEL_CAB_SHEETNAME.ToUpper Then
                            cWorkSheet = cWorkBookToUse.Worksheets(idxWsh)
                            Exit For
                        End If
                    Next

                    If cWorkSheet Is Nothing Then
                        cWorkSheet = cWorkBookToUse.Worksheets.Add(My.Resources.SN_EXCEL_CAB_SHEETNAME)
                    End If

                    ' The file is saved only when SaveBOMCabinetsAsExcel reached its end and
                    ' returned True. A1 mode is restored first so the saved workbook shows
                    ' ordinary references. Process.Start then opens the file with the program
                    ' associated with its extension.
                    If SaveBOMCabinetsAsExcel(cWorkSheet, cMainNode) Then
                        'Salva se il WS è stato riempito
                        cWorkBookToUse.CellReferenceMode = CellReferenceMode.A1
                        cWorkBookToUse.Save(strXSLFile)
                        System.Diagnostics.Process.Start(strXSLFile)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("Error Saving the MSExcelFile:" & vbCrLf & ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            'Segnala l'errore
            MessageBox.Show("Error Saving the MSExcelFile:" & vbCrLf & ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the sheet and returns True only when every step ran; an exception outside the inner
    ''' Try blocks leaves bRes False, and the caller then does not save. Placeholders are filled and
    ''' the start cell located before the titles are written. Rows are then written top-down, with
    ''' iRow always pointing at the next free zero-based row. The summary sections come last,
    ''' because the panel writers fill their totals lists while writing rows.
    ''' </summary>
    Private Function SaveBOMCabinetsAsExcel(cWorkSheet As Worksheet, cMainNode As UltraTreeNode) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim iRow As Integer
            Dim iCol As Integer
            Dim iDirectionRow As Integer

            'Setta  le posizioni - Verrano modificati se trova i tag
            m_iCol_Type = 0
            ' Default layout, restored on every call; only the start row and column can move, via
            ' GetEXCELStartCell. The offsets, not the declaration order, decide the layout. Type,
            ' Code, Descr and Material take offsets 0 to 3, followed by Qty, Total and TotalCab.
            ' The dimensions start at 10, and the border and price columns come after them.
            m_iCol_Qty = 4
            m_iCol_Code = 1
            m_iCol_Descr = 2
            m_iCol_Material = 3
            m_iCol_L = 10
            m_iCol_H = 11
            m_iCol_S = 12
            m_iCol_Area = 13

            m_iCol_BorderMat1 = 14
            m_iCol_BorderMat2 = 15
            m_iCol_BorderMat3 = 16
            m_iCol_BorderMat4 = 17
            m_iCol_Price = 18
            m_iCol_Total = 5
            m_iCol_TotalCab = 6

            m_iCol_BorderPrice1 = 19
            m_iCol_BorderPrice2 = 20
            m_iCol_BorderPrice3 = 21
            m_iCol_BorderPrice4 = 22
            ' Default start used when the sheet has no startbom marker: zero-based row 5, column
            ' 1.
            m_iStartRow = 5
            m_iStartCol = 1

            ' GetEXCELStartCell moves the start to the startbom marker. The Type title then lands
            ' in the marker cell itself, because its offset is 0, and replaces the marker text.
            FillDocumentData(cWorkSheet)
            GetEXCELStartCell(cWorkSheet, m_iStartCol, m_iStartRow)

            SetExcelTitles(cWorkSheet, m_iStartCol, m_iStartRow)
            ' SetExcelTitles received m_iStartRow ByRef and advanced it past the title row, so
            ' iRow starts at the first data row. With the default start row 5, titles sit in
            ' zero-based row 5 and data starts in row 6, which R1C1 formulas call R7.
            iRow = m_iStartRow
            iCol = m_iStartCol

            ' iDirectionRow turns a zero-based row index into the one-based number used in R1C1
            ' references. iFirstCabRow keeps the first data row so the grand-total SUM can start
            ' there.
            iDirectionRow = iRow + 1
            Dim iFirstCabRow As Object = iDirectionRow
            Dim iCurrentCabRow As Integer = iDirectionRow

            'Dichiara una lista che conterrà tutti i PANELS CHE NON VIENEGONO RILEVATI DENTRO NESSUN CABINET
            Dim aGenericTShapes As New List(Of Object)

            'Totali per materiale e per bordatura
            m_cListByMaterial = New PanelsByMaterial
            ' Fresh totals for each export, so a repeated export does not add onto the previous
            ' run's sums.
            m_cListMatBorders = New BordersByMaterial

            Dim strTotFormula As String

            'Ciclo a partire dal <<Main Cabinet>>
            For I As Integer = 0 To cMainNode.Nodes.Count - 1
                Dim cSubNode As UltraTreeNode = cMainNode.Nodes(I)
                ' Only checked nodes that carry a shape in DataKey are exported. An unchecked
                ' cabinet is skipped together with everything below it, since the recursion into
                ' children starts from the cabinet.
                If cSubNode.CheckedState Then
                    If cSubNode.DataKey Is Nothing = False Then
                        Dim tShapeChild = cSubNode.DataKey 'CIOE' IL NODO CABINET
                        ' A group shape is written as either a cabinet or a PROActive component.
                        ' Any other shape is collected for the no-cabinet block after all
                        ' cabinets.
                        If tShapeChild.instanceshape.type = EyeShapeTypes.triGroupShape Then
                            'GruppoShape --> Mi attendo un cabinet
                            If IsPROActiveElement(tShapeChild.instanceshape) = False Then 'ramo quantità originale
                                ' Each cabinet starts at the next free row, and its one-based
                                ' number is kept so the subtotal formula can point back at the
                                ' cabinet row. SetEXCELCabinetData always advances iRow by one,
                                ' even when it writes nothing, so the children always start
                                ' directly below.
                                iDirectionRow = iRow + 1

                                iCurrentCabRow = iDirectionRow
                                SetEXCELCabinetData(cWorkSheet, cSubNode, iCol, iRow)
                                SetEXCELChildrenData(cWorkSheet, cSubNode, iCol, iRow, 2, "")
                                ' After the children are written, iRow is the next free zero-based
                                ' index, which equals the one-based number of the last child row.
                                iCurrentCabRow = iRow
                            Else
                                ' A PROActive component always takes two rows, the component
                                ' and its service line. Its Total already includes its own
                                ' quantity, so its TotalCab cell repeats that Total.
                                iDirectionRow = iRow + 1
                                ' SetEXCELPROActiveData advances iRow by two, covering the
                                ' component row and its service row, so the next cabinet starts
                                ' below the service line.
                                SetEXCELPROActiveData(cWorkSheet, cSubNode, iCol, iRow)
                                iCurrentCabRow = iRow
                                Try
                                    cWorkSheet.Rows(iDirectionRow - 1).Cells(iCol + m_iCol_TotalCab).ApplyFormula("=R" & iDirectionRow & "C" & iCol + m_iCol_Total + 1)
                                Catch ex As Exception

                                End Try
                                Continue For
                            End If
                            Try
                                'RICAVA LA DIMENSIONE DA SCRIVERE
                                strTotFormula = "=("
                                ' Builds the cabinet subtotal: the children's Total cells are
                                ' summed and multiplied by the cabinet quantity. For a cabinet on
                                ' one-based row 7 with children on rows 8 and 9, start column 1
                                ' gives =(R8C7+R9C7) * R7C6 in the cabinet's TotalCab cell. A plus
                                ' sign follows a term only while IRange is below iRow, so the last
                                ' term has none.
                                For IRange As Integer = iDirectionRow + 1 To iCurrentCabRow
                                    strTotFormula = strTotFormula & "R" & IRange & "C" & iCol + m_iCol_Total + 1

                                    If IRange < iRow Then strTotFormula = strTotFormula & "+"
                                Next
                                strTotFormula = strTotFormula & ") * R" & iDirectionRow & "C" & iCol + m_iCol_Qty + 1
                                ' Rows() takes a zero-based index, hence iDirectionRow - 1, and
                                ' Cells() takes a zero-based column, hence no +1. A formula that
                                ' fails to apply is dropped, and that cabinet's TotalCab cell
                                ' stays empty.
                                cWorkSheet.Rows(iDirectionRow - 1).Cells(iCol + m_iCol_TotalCab).ApplyFormula(strTotFormula)
                            Catch ex As Exception

                            End Try
                        Else
                            ' Loose shapes are only remembered here. They are written later,
                            ' together, under one no-cabinet heading, so they never interrupt a
                            ' cabinet block.
                            aGenericTShapes.Add(tShapeChild)
                        End If
                    End If
                End If
            Next

            ' The no-cabinet block gets a bold heading row. Its TotalCab cell sums the panels'
            ' Total cells with no quantity factor, since the heading has no quantity of its own.
            If aGenericTShapes.Count > 0 Then
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_TotalCab).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Type).Value = My.Resources.SN_EXCEL_NOCABINET

                iRow = iRow + 1
                ' Once iRow has moved past the heading, the heading's zero-based index plus one
                ' equals iRow, so iDirectionRow is the heading's one-based number. The subtotal
                ' range therefore starts on the row just after it.
                iDirectionRow = iRow
                For idxItem As Integer = 0 To aGenericTShapes.Count - 1
                    Dim objItem As Object = aGenericTShapes(idxItem)
                    ' SetEXCELPanelData writes nothing for shapes that are none of its three panel
                    ' kinds, so such loose shapes produce no row and do not advance iRow.
                    SetEXCELPanelData(cWorkSheet, objItem, iCol, iRow, 0, "")
                Next
                iCurrentCabRow = iRow

                Try
                    strTotFormula = "=("
                    For IRange As Integer = iDirectionRow + 1 To iCurrentCabRow
                        strTotFormula = strTotFormula & "R" & IRange & "C" & iCol + m_iCol_Total + 1

                        If IRange < iRow Then strTotFormula = strTotFormula & "+"
                    Next
                    strTotFormula = strTotFormula & ")"
                    ' The formula goes into the heading row, at zero-based index iDirectionRow -
                    ' 1.
                    cWorkSheet.Rows(iDirectionRow - 1).Cells(iCol + m_iCol_TotalCab).ApplyFormula(strTotFormula)
                Catch ex As Exception

                End Try
            End If

            Dim strFormula As String
            ' The grand total sums the TotalCab column from the first data row down to the row
            ' just above the total row. Each cabinet therefore counts once through its subtotal,
            ' while child rows, whose TotalCab is empty, add nothing. Example: data on one-based
            ' rows 7 to 9 leaves iRow at 9, the total goes on zero-based row 10 (R11), and the
            ' formula is =SUM(R7C8: R10C8).
            strFormula = "=" & "SUM(R" & iFirstCabRow & "C" & iCol + m_iCol_TotalCab + 1 & ": R" & iRow + 1 & "C" & iCol + m_iCol_TotalCab + 1 & ")"

            Try
                Dim iTotRow As Object = iRow + 1
                ' The label goes in the Total column and the sum in TotalCab, one row below the
                ' blank row left after the data.
                cWorkSheet.Rows(iTotRow).Cells(iCol + m_iCol_Total).Value = My.Resources.SN_TITLE_TOTAL
                cWorkSheet.Rows(iTotRow).Cells(iCol + m_iCol_TotalCab).ApplyFormula(strFormula)
                cWorkSheet.Rows(iTotRow).Cells(iCol + m_iCol_Total).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                cWorkSheet.Rows(iTotRow).Cells(iCol + m_iCol_TotalCab).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
            Catch ex As Exception

            End Try

            ' Leaves one blank row after the total row before the material section starts.
            iRow = iRow + 3
            SetExcelMaterialTitles(cWorkSheet, m_iStartCol, iRow)

            ' One row per key of material name, type and thickness, with the summed area in the
            ' units of L × H / 1000000. In this section the Qty column holds the thickness and the
            ' Total column the area, matching the headings from SetExcelMaterialTitles.
            Dim pIPLListmaterials As Dictionary(Of String, PanelsByMaterial.Panels) = m_cListByMaterial.MaterialList
            For Each pItem2 As KeyValuePair(Of String, PanelsByMaterial.Panels) In pIPLListmaterials
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Descr).Value = pItem2.Value.Material
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Material).Value = pItem2.Value.MaterialType
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Qty).Value = pItem2.Value.Material_S
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Total).Value = pItem2.Value.Material_Area
                iRow = iRow + 1
            Next

            ' One blank row separates each summary section from the previous one.
            iRow = iRow + 2
            SetExcelBordersTitles(cWorkSheet, m_iStartCol, iRow)

            ' Border lengths grouped by border material, type and thickness, with the same column
            ' reuse as the material section. The stored length is divided by 1000, the linear
            ' counterpart of the /1000000 applied to panel areas; for example, 2400 stored is
            ' written as 2.4.
            Dim pIBLListmaterials As Dictionary(Of String, BordersByMaterial.Borders) = m_cListMatBorders.MaterialList
            For Each pItem4 As KeyValuePair(Of String, BordersByMaterial.Borders) In pIBLListmaterials
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Descr).Value = pItem4.Value.Material
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Material).Value = pItem4.Value.MaterialType
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Qty).Value = pItem4.Value.Material_S
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Total).Value = pItem4.Value.Material_Length / 1000
                iRow = iRow + 1
            Next

            iRow = iRow + 2
            SetExcelPanelBordersTitles(cWorkSheet, m_iStartCol, iRow)

            ' The same border lengths, split further by the panel material they were applied to.
            ' The panel material appears in the Code column.
            Dim pIBLListBymaterials As Dictionary(Of String, BordersByMaterial.Borders) = m_cListMatBorders.MaterialByPanel
            For Each pItem As KeyValuePair(Of String, BordersByMaterial.Borders) In pIBLListBymaterials
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Code).Value = pItem.Value.MaterialPanel
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Descr).Value = pItem.Value.Material
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Material).Value = pItem.Value.MaterialType
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Qty).Value = pItem.Value.Material_S
                cWorkSheet.Rows(iRow).Cells(iCol + m_iCol_Total).Value = pItem.Value.Material_Length / 1000
                iRow = iRow + 1
            Next

            bRes = True
        Catch ex As Exception

        End Try

        Return bRes
    End Function

    ' Riempie un workbook aperto con i dati specifici
    Private Sub FillDocumentData(cWorkSheet As Worksheet)
        ' Scans the top-left block, zero-based rows 0–40 and columns 0–20, and replaces each cell
        ' whose text starts with $ by the document property it names. Cells outside that block are
        ' never substituted. The whole cell text is the token, so a cell starting with $ that is
        ' not an exact token is blanked. Any exception stops the scan silently and leaves later
        ' cells untouched.
        Try

            'cerca i segnaposto delle proprietà
            For iRow As Integer = 0 To 40
                For iCol As Integer = 0 To 20
                    If cWorkSheet.Rows(iRow).Cells(iCol).Value Is Nothing = False Then
                        If cWorkSheet.Rows(iRow).Cells(iCol).Value.ToString.StartsWith("$") Then
                            cWorkSheet.Rows(iRow).Cells(iCol).Value = GetDocumentProperty(cWorkSheet.Rows(iRow).Cells(iCol).Value.ToString)
                        End If
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
    End Sub

    'cerca il punto da inziare con l'export
    Private Sub GetEXCELStartCell(cWorkSheet As Worksheet, ByRef iStartCol As Integer, ByRef iStartRow As Integer)
        ' Searches the same 41 by 21 block, row by row, for a cell whose text is exactly startbom,
        ' ignoring case. The first hit in row order wins. Without a marker, the ByRef start values
        ' keep the defaults the caller set.
        Try

            For iRow As Integer = 0 To 40
                For iCol As Integer = 0 To 20
                    If cWorkSheet.Rows(iRow).Cells(iCol).Value Is Nothing = False Then
                        If cWorkSheet.Rows(iRow).Cells(iCol).Value.ToString.ToLower = "startbom" Then
                            iStartRow = iRow
                            iStartCol = iCol
                            Exit Sub
                        End If
                    End If
                Next
            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the column headings on iRow and advances it by one. The whole row is bold, with a
    ''' font height 20 units above the normal style. Only the first two border price columns get a
    ''' heading, since only those two receive values from the panel writers.
    ''' </summary>
    Private Sub SetExcelTitles(cWorkSheet As Worksheet, iStartCol As Integer, ByRef iRow As Integer)
        Dim iCellheight As Integer
        Dim wb As Workbook

        wb = cWorkSheet.Workbook
        iCellheight = wb.Styles.NormalStyle.StyleFormat.Font.Height
        cWorkSheet.Rows(iRow).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).CellFormat.Font.Height = iCellheight + 20

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_TITLE_TYPE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = My.Resources.SN_TITLE_QTY
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = My.Resources.SN_TITLE_CODE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = My.Resources.SN_TITLE_DESCR
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = My.Resources.SN_TITLE_MATERIAL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L).Value = My.Resources.SN_TITLE_L
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H).Value = My.Resources.SN_TITLE_H
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S).Value = My.Resources.SN_TITLE_S
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Area).Value = My.Resources.SN_TITLE_AREA

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat1).Value = My.Resources.SN_TITLE_BORDER1
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat2).Value = My.Resources.SN_TITLE_BORDER2
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat3).Value = My.Resources.SN_TITLE_BORDER3
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat4).Value = My.Resources.SN_TITLE_BORDER4
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = My.Resources.SN_TITLE_PRICE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).Value = My.Resources.SN_TITLE_TOTAL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TotalCab).Value = My.Resources.SN_TITLE_TOTALCAB

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice1).Value = My.Resources.SN_TITLE_BORDER_PRICE1
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice2).Value = My.Resources.SN_TITLE_BORDER_PRICE2
        iRow = iRow + 1
    End Sub

    ''' <summary>
    ''' Heading row for the per-material area summary. The Descr column is titled material, the
    ''' Material column type, the Qty column thickness and the Total column area. Only these cells
    ''' are bold, not the whole row, and iRow advances by one.
    ''' </summary>
    Private Sub SetExcelMaterialTitles(cWorkSheet As Worksheet, iStartCol As Integer, ByRef iRow As Integer)
        Dim iCellheight As Integer
        Dim wb As Workbook

        wb = cWorkSheet.Workbook
        iCellheight = wb.Styles.NormalStyle.StyleFormat.Font.Height


        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_TITLE_MATERIAL_SECTION
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = My.Resources.SN_TITLE_MATERIAL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = My.Resources.SN_TITLE_TYPE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = My.Resources.SN_TITLE_S
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).Value = My.Resources.SN_TITLE_AREA
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        iRow = iRow + 1
    End Sub

    ''' <summary>
    ''' Heading row for border totals by material. The layout matches the material section, but the
    ''' Total column gets a length heading.
    ''' </summary>
    Private Sub SetExcelBordersTitles(cWorkSheet As Worksheet, iStartCol As Integer, ByRef iRow As Integer)
        Dim iCellheight As Integer
        Dim wb As Workbook
        wb = cWorkSheet.Workbook
        iCellheight = wb.Styles.NormalStyle.StyleFormat.Font.Height

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_TITLE_BORDER_SECTION
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = My.Resources.SN_TITLE_MATERIAL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = My.Resources.SN_TITLE_TYPE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = My.Resources.SN_TITLE_S
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).Value = My.Resources.SN_TITLE_LENGTH
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        iRow = iRow + 1
    End Sub

    ''' <summary>
    ''' Heading row for border totals split by panel material. It adds a panel heading over the Code
    ''' column, where the data rows put the panel material.
    ''' </summary>
    Private Sub SetExcelPanelBordersTitles(cWorkSheet As Worksheet, iStartCol As Integer, ByRef iRow As Integer)
        Dim iCellheight As Integer
        Dim wb As Workbook
        wb = cWorkSheet.Workbook
        iCellheight = wb.Styles.NormalStyle.StyleFormat.Font.Height

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_TITLE_BORDERPANEL_SECTION
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = My.Resources.SN_TITLE_PANEL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = My.Resources.SN_TITLE_MATERIAL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = My.Resources.SN_TITLE_TYPE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = My.Resources.SN_TITLE_S
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).Value = My.Resources.SN_TITLE_LENGTH
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        iRow = iRow + 1
    End Sub


#Region "CABINETS"
    ''' <summary>
    ''' Writes one bold cabinet row with its label, quantity, cabinet code and BOM description.
    ''' Nothing is written for single-panel assemblies or when the element is not an assembly, yet
    ''' iRow still advances by one. The caller's subtotal formula relies on this, because it assumes
    ''' the cabinet occupies exactly one row above its children.
    ''' </summary>
    Private Sub SetEXCELCabinetData(cWorkSheet As Worksheet, cCabNode As UltraTreeNode, iStartCol As Integer, ByRef iRow As Integer)
        Try
            Dim tShapeChild As Object = cCabNode.DataKey 'CIOE' IL NODO CABINET
            If IsSinglePanelAssembly(tShapeChild.instanceshape) = False Then
                Dim strDescr As String
                strDescr = My.Resources.SN_EXCEL_CABINET

                ' A top assembly gets the top label here. Its plain panel children are later
                ' written by SetEXCELTopPanelData.
                If IsTopAssembly(tShapeChild.instanceshape) Then
                    strDescr = My.Resources.SN_EXCEL_TOP
                End If

                Dim cIZChild As interop.ValvaVik.IZElement
                cIZChild = XFormTShapeToIZElement(tShapeChild)

                If cIZChild.Type = interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim iZAss As interop.ValvaVik.IZAssembly
                    iZAss = CType(cIZChild, interop.ValvaVik.IZAssembly)

                    Dim strBomPN As String = iZAss.BOMPartNumber
                    Dim strBomDescr As String = iZAss.BOMDescription

                    Dim iQty As Integer = 1
                    ' The quantity is 1 unless the assembly uses a user-set BOM quantity. Every
                    ' writer in this class applies the same rule.
                    If iZAss.UseUserSetBOMQuantity Then iQty = iZAss.UserSetBOMQuantity

                    'Legge la proprietà GARDENIA_CAB_ID
                    Dim cMgr As interop.ValvaVik.IZCustomPropMgr = cIZChild.CustomPropMgr()
                    Dim strCabinetCode As String = ""
                    ' A missing GARDENIA_CAB_ID leaves the code empty instead of aborting the row.
                    Try
                        strCabinetCode = cMgr.GetValueByName("GARDENIA_CAB_ID")
                    Catch ex As Exception
                    End Try

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TotalCab).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strDescr
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strCabinetCode
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = strBomDescr
                End If
            End If

        Catch ex As Exception

        End Try

        iRow = iRow + 1
    End Sub

    ''' <summary>
    ''' Writes the contents of one cabinet node. Hardware children are gathered in cHWList and
    ''' written as a block just before the next drawer, door or sub-cabinet child, or after the last
    ''' child. Drawer and door groups get a heading row and are written recursively, two spaces
    ''' further indented. Sub-cabinet children only flush the pending hardware and write nothing of
    ''' their own. Every call in this class passes an empty strSubCabinetName.
    ''' </summary>
    Private Sub SetEXCELChildrenData(cWorkSheet As Worksheet, cCabNode As UltraTreeNode, iStartCol As Integer, ByRef iRow As Integer, iSpaceIndent As Integer, strSubCabinetName As String)
        'Scrive il dato relativo ad un cabinet
        'Cicla fra i figli alla ricerca di Drawer Door o SubCabinets
        'Il cabinet corrente è cCABNode
        Dim tShapeChild As Object
        Dim cNodeChild As UltraTreeNode

        Dim cHWList As New List(Of HWData)

        'Cicla tutti i NODI non SINGLE PANELS di tipo Cabinet
        For I As Integer = 0 To cCabNode.Nodes.Count - 1
            ' Unchecked children, and children without a shape, are skipped together with anything
            ' below them.
            cNodeChild = cCabNode.Nodes(I)

            'CERCA GLI HARDWARE E LI ACCORPA IN QUELLO CORRENTE
            If cNodeChild.CheckedState Then
                tShapeChild = cNodeChild.DataKey
                If tShapeChild Is Nothing = False Then
                    ' The group kind is decided from the child's parent shape, not from the child
                    ' itself.
                    If IsDrawersAssembly(tShapeChild.parent.instanceshape) Then
                        ' Pending hardware is flushed before the heading, so it follows the rows
                        ' written for earlier siblings and does not fall inside the group.
                        If cHWList.Count > 0 Then
                            SetEXCELHardwareData(cWorkSheet, cHWList, iStartCol, iRow, iSpaceIndent + 2, "")
                            cHWList.Clear()
                        End If

                        'è un assemblato di cassetti
                        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_EXCEL_DRAWER
                        ' The heading row carries only the type text, with no quantity or total.
                        ' The group's rows follow directly below it.
                        iRow = iRow + 1
                        ' The recursion shares the same iRow ByRef, so the group's rows continue
                        ' the running row index.
                        SetEXCELChildrenData(cWorkSheet, cNodeChild, iStartCol, iRow, iSpaceIndent + 2, "")
                    ElseIf IsDoorsAssembly(tShapeChild.parent.instanceshape) Then

                        If cHWList.Count > 0 Then
                            SetEXCELHardwareData(cWorkSheet, cHWList, iStartCol, iRow, iSpaceIndent + 2, "")
                            cHWList.Clear()
                        End If

                        'è un assemblato di ante
                        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_EXCEL_DOOR
                        iRow = iRow + 1
                        SetEXCELChildrenData(cWorkSheet, cNodeChild, iStartCol, iRow, iSpaceIndent + 2, "")
                    ElseIf IsAssemblyHW(tShapeChild.instanceshape) Then
                        'Se sei un subassembly lo aggiunge alla lista degli HW
                        If tShapeChild.instanceshape.type = EyeShapeTypes.triCompoundShape Then
                            'Solo se arriva dal VB NCL Risali ad Elemento
                            tShapeChild = tShapeChild.parent
                        End If

                        ' For a compound shape, its parent is converted instead. The element
                        ' handed to PopulateHWList is the one whose children are listed; that
                        ' element itself gets no row.
                        Dim cIZChild As interop.ValvaVik.IZElement
                        cIZChild = XFormTShapeToIZElement(tShapeChild)
                        PopulateHWList(cIZChild, cHWList)
                    ElseIf IsAssemblyCabinet(tShapeChild.parent.instanceshape) Then
                        'scrittura hardware in caso di sottocabinets
                        If cHWList.Count > 0 Then
                            SetEXCELHardwareData(cWorkSheet, cHWList, iStartCol, iRow, iSpaceIndent + 2, "")
                            cHWList.Clear()
                        End If

                    Else
                        'Pannello singolo o panello top
                        Dim tShapeCabinet As Object = cCabNode.DataKey
                        ' Whether a panel is written as a top panel depends on the cabinet node,
                        ' not on the panel. Every plain child of a top assembly goes to
                        ' SetEXCELTopPanelData without any check of its panel kind.
                        If IsTopAssembly(tShapeCabinet.instanceshape) Then
                            'Se sei un panello top
                            SetEXCELTopPanelData(cWorkSheet, tShapeChild, iStartCol, iRow, iSpaceIndent + 2, "")
                        Else
                            'Pannello --> Stampa le cose tipiche dei pannelli
                            SetEXCELPanelData(cWorkSheet, tShapeChild, iStartCol, iRow, iSpaceIndent + 2, "")
                        End If
                    End If
                End If
            End If
        Next

        'Controllo se ho degli hardware da mettere
        If cHWList.Count > 0 Then
            ' Hardware left over after the last child is written at the end of the cabinet block.
            SetEXCELHardwareData(cWorkSheet, cHWList, iStartCol, iRow, iSpaceIndent + 2, "")
            'Dispose
            cHWList.Clear()
            cHWList = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds each child of a hardware element to cHWList, merging by part number. Items with the
    ''' same part number add their quantities into the first entry, which keeps its own price and
    ''' name; for example, two children with part number H1 and quantities 1 and 2 give one entry of
    ''' quantity 3. Children without a part number are dropped. An assembly whose BOM expansion
    ''' state is true is not listed; its children are added recursively into the same list instead.
    ''' </summary>
    Private Sub PopulateHWList(cIZHWElmParent As interop.ValvaVik.IZElement, cHWList As List(Of HWData))

        Dim colSblocks As Object
        colSblocks = cIZHWElmParent.GetChildren()


        Dim cIZHW As interop.ValvaVik.IZElement
        Dim strPN As String
        Dim strDescr As String
        Dim iQty As Integer
        Dim dblTempPrice As Double
        Dim bIncludedInBOM As Boolean
        Dim bExpadedAsComponent As Boolean

        Dim pItem As HWData
        Dim I As Integer
        For I = 0 To colSblocks.length - 1

            cIZHW = colSblocks(I)

            strPN = ""
            strDescr = ""
            ' Defaults for each child: quantity 1 and no price. Only a user-set BOM quantity
            ' overrides the 1.
            iQty = 1
            dblTempPrice = 0
            bIncludedInBOM = True
            bExpadedAsComponent = False

            ' Assemblies and parts expose the same BOM fields through different interfaces, hence
            ' the two casts. Only assemblies report an expansion state, so a part is always listed
            ' directly.
            If cIZHW.Type = interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim iZAss2 As interop.ValvaVik.IZAssembly
                iZAss2 = CType(cIZHW, interop.ValvaVik.IZAssembly)
                strPN = iZAss2.BOMPartNumber
                strDescr = iZAss2.BOMDescription
                If iZAss2.UseUserSetBOMQuantity Then iQty = iZAss2.UserSetBOMQuantity

                bIncludedInBOM = iZAss2.IncludedInBOM
                Dim bState As Boolean = False
                bExpadedAsComponent = iZAss2.GetExpansionStateInBOM(bState)
            Else
                Dim iZPart2 As interop.ValvaVik.IZPart
                iZPart2 = CType(cIZHW, interop.ValvaVik.IZPart)
                strPN = iZPart2.BOMPartNumber
                strDescr = iZPart2.BOMDescription
                If iZPart2.UseUserSetBOMQuantity Then iQty = iZPart2.UserSetBOMQuantity

                bIncludedInBOM = iZPart2.IncludedInBOM
            End If

            If bExpadedAsComponent = False Then
                'Verifica se è già in lista SOLO SE HO UN PN'
                Dim iFoundIdx As Integer = -1
                For J As Integer = 0 To cHWList.Count - 1
                    pItem = cHWList(J)
                    ' Matching runs only for a non-empty part number, so items without a part
                    ' number never merge; they are also not added below.
                    If strPN <> "" Then
                        If pItem.Code = strPN Then
                            iFoundIdx = J
                            Exit For
                        End If
                    End If
                Next

                If iFoundIdx >= 0 Then
                    'Trovato --> Aggiorna la quantità
                    pItem = cHWList(iFoundIdx)
                    ' HWData is a class, so changing pItem updates the entry already stored in the
                    ' list.
                    pItem.Quantity = pItem.Quantity + iQty
                Else
                    'L'aggiunge SOLO se ha un PN
                    If strPN <> "" Then
                        ' The price list takes precedence. When it has no entry, or its entry
                        ' reads as 0, the OKE_PRICE property is used, with a comma turned into a
                        ' point so Val reads it: 12,5 becomes 12.5. Val reads only the leading
                        ' number and returns 0 for empty text, so a missing property leaves the
                        ' price at 0.
                        dblTempPrice = Val(GetHWPriceFromExcelSheet(strPN))
                        If dblTempPrice = 0 Then
                            Dim cIZPropMgr As interop.ValvaVik.IZCustomPropMgr = cIZHW.CustomPropMgr
                            Try
                                Dim strPriceProp As String = cIZPropMgr.GetValueByName("OKE_PRICE")
                                If strPriceProp <> "" Then
                                    dblTempPrice = Val(strPriceProp.Replace(",", "."))
                                End If
                            Catch ex As Exception
                                'NON PRENDE IL PREZZO
                            End Try
                        End If

                        ' The element name is kept for the Material column of the hardware row.
                        pItem = New HWData(iQty, strPN, strDescr, cIZHW.Name, dblTempPrice)
                        cHWList.Add(pItem)
                    End If
                End If
            End If

            ' An expanded assembly was skipped by the listing above and is recursed into here. Its
            ' children merge into the same list, sharing entries with the parent's other children.
            If cIZHW.Type = interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                If bExpadedAsComponent Then
                    'Se arrivo qua si tratta di un assemblato
                    PopulateHWList(cIZHW, cHWList)
                End If
            End If
        Next
    End Sub


    'Recuperare la lista degli elementi hardware
    Private Sub SetEXCELHardwareData(cWorkSheet As Worksheet, cHWList As List(Of HWData), iStartCol As Integer, ByRef iRow As Integer, iSpaceIndent As Integer, strSubCabinetName As String)
        ' Writes one row per HWData and advances iRow past them. The indent is that many spaces in
        ' front of the type text. A non-empty sub-cabinet name is wrapped in angle brackets and
        ' placed before the type text.
        Dim strSpaceIndent As String = ""
        If iSpaceIndent > 0 Then
            strSpaceIndent = Space(iSpaceIndent)
        End If

        If strSubCabinetName <> "" Then strSubCabinetName = "<" & strSubCabinetName & ">"

        Dim I As Integer
        Dim pItem As HWData
        For I = 0 To cHWList.Count - 1
            pItem = cHWList(I)
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpaceIndent & strSubCabinetName & My.Resources.SN_EXCEL_HW
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = pItem.Quantity
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = pItem.Code
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = pItem.Description
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = pItem.Name
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = pItem.Price

            ' 1.ToString() is the string 1, and VB's + with a number and a string adds
            ' numerically, so iDirectionRow holds the text of iRow + 1, the one-based row number.
            ' On zero-based row 12 with start column 1, the total is =R13C20* R13C6, which is
            ' price times quantity.
            Dim iDirectionRow As String = iRow + 1.ToString()
            Dim strTOTFormula As String = "=" & "R" & iDirectionRow & "C" & (iStartCol + m_iCol_Price + 1).ToString() & "*" & " R" & iDirectionRow & "C" & (iStartCol + m_iCol_Qty + 1).ToString()
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strTOTFormula)
            iRow = iRow + 1
        Next
    End Sub


    'Dati relativi ad un componente PROActive
    Private Sub SetEXCELPROActiveData(cWorkSheet As Worksheet, cPROActiveNode As UltraTreeNode, iStartCol As Integer, ByRef iRow As Integer)
        ' Writes a PROActive component as two rows and advances iRow by two. The component row
        ' holds quantity, code, description, element name, price and a Price × Qty total; the
        ' service row holds only a description. When the node is unchecked or has no shape,
        ' nothing is written and iRow is unchanged.
        Dim tShapeChild As Object

        'Prende il TShape del nodo --> GruppoShape
        If cPROActiveNode.CheckedState Then
            tShapeChild = cPROActiveNode.DataKey
            If tShapeChild Is Nothing = False Then

                'tShapeChild è il GruppoSHAPE
                Dim cIZGroup As interop.ValvaVik.IZElement
                cIZGroup = XFormTShapeToIZElement(tShapeChild)

                Dim strBomPN As String = ""
                Dim strBomDescr As String = ""
                Dim iQty As Integer = 1

                If cIZGroup.Type = interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim iZAss As interop.ValvaVik.IZAssembly
                    iZAss = CType(cIZGroup, interop.ValvaVik.IZAssembly)
                    strBomPN = iZAss.BOMPartNumber
                    strBomDescr = iZAss.BOMDescription
                    If iZAss.UseUserSetBOMQuantity Then iQty = iZAss.UserSetBOMQuantity
                Else
                    Dim iZPart As interop.ValvaVik.IZPart
                    iZPart = CType(cIZGroup, interop.ValvaVik.IZPart)
                    strBomPN = iZPart.BOMPartNumber
                    strBomDescr = iZPart.BOMDescription
                    If iZPart.UseUserSetBOMQuantity Then iQty = iZPart.UserSetBOMQuantity
                End If

                Dim dblHWPrice As Double = 0
                ' Without a BOM part number, the element name serves as the code, both in the row
                ' and for the price lookup.
                If strBomPN = "" Then

                    'Recupera il nome che gli ho appoggiato
                    strBomPN = cIZGroup.Name
                End If

                Dim strCompany As String = ""

                ' Same price order as for hardware: the price list first, then the OKE_PRICE
                ' property, otherwise 0.
                dblHWPrice = Val(GetHWPriceFromExcelSheet(strBomPN))
                If dblHWPrice = 0 Then
                    'Legge il prezzo
                    Dim cIZPropMgr As interop.ValvaVik.IZCustomPropMgr = cIZGroup.CustomPropMgr()
                    Try
                        Dim strPriceProp As String = cIZPropMgr.GetValueByName("OKE_PRICE")
                        If strPriceProp <> "" Then
                            dblHWPrice = Val(strPriceProp.Replace(",", "."))
                        End If
                    Catch ex As Exception
                        'NON PRENDE IL PREZZO
                    End Try

                End If
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strCompany & My.Resources.SN_EXCEL_COMPONENT
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strBomPN
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = strBomDescr
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = cIZGroup.Name
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = dblHWPrice

                Dim iDirectionRow As String = iRow + Val(1.ToString())
                ' In the column terms, the integer sum plus the string 1 is also added
                ' numerically, so with start column 1 the Price reference is C20 and the Qty
                ' reference C6.
                Dim strTOTFormula As String = "=" & "R" & iDirectionRow & "C" & iStartCol + m_iCol_Price + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + m_iCol_Qty + 1.ToString()
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strTOTFormula)

                iRow = iRow + 1
                'scrive anche l'operazione da eseguire nella linea successiva
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = strCompany & My.Resources.SN_EXCEL_SERVICE

                iRow = iRow + 1
            End If

        End If
    End Sub


#End Region

#Region "PANELS"
    ''' <summary>
    ''' Writes one row for a panel shape and adds its area to the material totals. Standard and
    ''' generic panels read their edge borders from the panel object and add border lengths to the
    ''' border totals. Curved panels take border texts from custom properties and add nothing there.
    ''' A shape of none of these kinds writes nothing. In every kind iRow advances only after the
    ''' row and its totals are complete, so an exception partway leaves iRow where it was.
    ''' </summary>
    Private Sub SetEXCELPanelData(cWorkSheet As Worksheet, objTShape As Object, iStartCol As Integer, ByRef iRow As Integer, iSpaceIndent As Integer, strSubCabinetName As String)


        If IsShapeAPanel(objTShape.instanceshape) Then

            'RISALGO AL TIZIO IZELEMENT
            Dim cIZPanel As interop.ValvaVik.IZElement
            cIZPanel = XFormTShapeToIZElement(objTShape)
            Dim IZPart As interop.ValvaVik.IZPart
            IZPart = CType(cIZPanel, interop.ValvaVik.IZPart)

            Dim iQty As Integer = 1

            Dim cIZPropMgr As interop.ValvaVik.IZCustomPropMgr
            Dim strIdCode As String = ""
            cIZPropMgr = cIZPanel.CustomPropMgr

            Try
                ' A missing ID code property leaves the Code column empty instead of dropping the
                ' row.
                strIdCode = cIZPropMgr.GetValueByName("GARDENIA_IDCODE")
            Catch ex As Exception
                'NON PRENDE IL CODE
            End Try

            Try

                If IZPart.UseUserSetBOMQuantity Then iQty = IZPart.UserSetBOMQuantity

                Dim cPannello As Pannello
                ' The panel object supplies the material, dimensions, border data and fallback
                ' unit price used for this row.
                cPannello = New Pannello(cIZPanel, objTShape.instanceshape)

                Dim bCoverBorders As Boolean = False
                Try
                    ' If reading the cover-borders flag fails, the flag stays False and the
                    ' suppress toggle below is skipped.
                    bCoverBorders = cPannello.GetCoverBordersForBOM
                Catch ex As Exception
                    'Non prende nessuna bordatura
                End Try

                ' The material price list wins. Val of an empty or non-numeric lookup result is 0,
                ' and then the panel's own UnitPrice is used, so a list price of exactly 0 also
                ' falls back to UnitPrice.
                Dim dblMatPanPrice As Double = Val(GetMaterialPriceFromExcel(cPannello.MaterialType))
                If dblMatPanPrice = 0 Then
                    dblMatPanPrice = cPannello.UnitPrice
                End If

                'Bordatura
                Dim dblBorderPrice1 As Double = 0
                Dim dblBorderPrice2 As Double = 0
                Dim dblBorderPrice3 As Double = 0
                Dim dblBorderPrice4 As Double = 0

                Dim strBorderMat1 As String = ""
                Dim strBorderMat2 As String = ""
                Dim strBorderMat3 As String = ""
                Dim strBorderMat4 As String = ""

                Try
                    ' Each valid and active border goes into slot 1 to 4 according to its
                    ' BorderID; a BorderID outside 1–4 is ignored. For each slot, the border's
                    ' unit price and material type are kept for the row. Its sectioned length goes
                    ' into the border totals under the panel material. An exception stops reading
                    ' further borders but keeps whatever was already gathered.
                    If cPannello.BordersCount > 0 Then
                        For idxBorder As Integer = 0 To cPannello.Borders.Length - 2
                            Dim cBorder As Border
                            cBorder = cPannello.Borders(idxBorder)
                            If cBorder.AreSettingsValid And cBorder.IsActive Then
                                Select Case cBorder.BorderID

                                    Case 1

                                        dblBorderPrice1 = cBorder.UnitPrice
                                        strBorderMat1 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                    Case 2

                                        dblBorderPrice2 = cBorder.UnitPrice
                                        strBorderMat2 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                    Case 3

                                        dblBorderPrice3 = cBorder.UnitPrice
                                        strBorderMat3 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                    Case 4

                                        dblBorderPrice4 = cBorder.UnitPrice
                                        strBorderMat4 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                End Select
                            End If
                        Next
                    End If
                Catch ex As Exception
                    'Non prende nessuna bordatura
                End Try


                If bCoverBorders Then
                    ' The features are set suppressed and then unsuppressed, so they end
                    ' unsuppressed. Both calls run only when the cover-borders flag was read as
                    ' True.
                    cPannello.SetFeaturesSuppressedState(True)
                    cPannello.SetFeaturesSuppressedState(False)
                End If


                Dim dblBorderPriceTmp2 As Double
                ' Border prices work the other way round from the panel price. The border's own
                ' UnitPrice is the default, and a positive price-list entry replaces it; a list
                ' value of 0 or less is ignored.
                If strBorderMat1 <> "" Then
                    dblBorderPriceTmp2 = Val(GetMaterialPriceFromExcel(strBorderMat1))
                    If dblBorderPriceTmp2 > 0 Then
                        dblBorderPrice1 = dblBorderPriceTmp2
                    End If
                End If

                Dim dblBorderPriceTmp As Double
                If strBorderMat2 <> "" Then
                    dblBorderPriceTmp = Val(GetMaterialPriceFromExcel(strBorderMat2))
                    If dblBorderPriceTmp > 0 Then
                        dblBorderPrice2 = dblBorderPriceTmp
                    End If
                End If

                If strBorderMat3 <> "" Then
                    Dim dblBorderPriceTmp1 As Double
                    dblBorderPriceTmp1 = Val(GetMaterialPriceFromExcel(strBorderMat3))
                    If dblBorderPriceTmp1 > 0 Then
                        dblBorderPrice3 = dblBorderPriceTmp1
                    End If
                End If

                If strBorderMat4 <> "" Then
                    Dim dblBorderPriceTmp3 As Double
                    dblBorderPriceTmp3 = Val(GetMaterialPriceFromExcel(strBorderMat4))
                    If dblBorderPriceTmp3 > 0 Then
                        dblBorderPrice4 = dblBorderPriceTmp3
                    End If
                End If

                Dim strSpaceIndent As String = ""
                If iSpaceIndent > 0 Then
                    strSpaceIndent = Space(iSpaceIndent)
                End If

                ' Wraps a non-empty sub-cabinet name in angle brackets before the type text. Since
                ' every call passes an empty name, only the indent appears.
                If strSubCabinetName <> "" Then strSubCabinetName = "<" & strSubCabinetName & ">"

                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpaceIndent & strSubCabinetName & My.Resources.SN_EXCEL_PANEL                'tipo
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty                                                        'qty
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strIdCode                                                  'Id Code
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = IZPart.BOMDescription                                     'Descr
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = cPannello.MaterialType                                 'Material
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L).Value = cPannello.L                                                   'L
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H).Value = cPannello.H                                                   'H
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S).Value = cPannello.S                                                   'S
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat1).Value = strBorderMat1
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat2).Value = strBorderMat2
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat3).Value = strBorderMat3
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat4).Value = strBorderMat4
                ' The two border cost cells below pair opposite edges. BorderPrice1 holds edges 2
                ' and 4, and BorderPrice2 holds edges 1 and 3, each as unit price times edge
                ' length divided by 1000. With 0.5 per unit on edges 2 and 4 of length 600 each,
                ' BorderPrice1 is (300 + 300) / 1000 = 0.6. An edge without an active border keeps
                ' price 0 and adds nothing.
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = dblMatPanPrice

                '*** BORDERS REFACTORING
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice1).Value = (dblBorderPrice2 * cPannello.Border2L + dblBorderPrice4 * cPannello.Border4L) / 1000
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice2).Value = (dblBorderPrice1 * cPannello.Border1L + dblBorderPrice3 * cPannello.Border3L) / 1000
                '*****************************************

                Dim iDirectionRow As String = iRow + Val(1.ToString())
                ' Area = L × H / 1000000. With L 600 and H 720 on zero-based row 9 and start
                ' column 1, the formula is =((R10C12* R10C13)/1000000), which yields 0.432.
                Dim strAreaFormula = "=" & "((R" & iDirectionRow & "C" & iStartCol + m_iCol_L + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + m_iCol_H + 1.ToString() & ")/1000000) "
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Area).ApplyFormula(strAreaFormula)
                '*** BORDERS REFACTORING
                Dim strTOTFormula As String = "=" & "((R" & iDirectionRow & "C" & iStartCol + m_iCol_Area + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + +m_iCol_Price + 1.ToString() & ")" & " + R" & iDirectionRow & "C" & iStartCol + m_iCol_BorderPrice1 + 1.ToString() & " + R" & iDirectionRow & "C" & iStartCol + m_iCol_BorderPrice2 + 1.ToString() & ") * R" & iDirectionRow & "C" & iStartCol + m_iCol_Qty + 1.ToString()
                ' Row total = (Area × Price + BorderPrice1 + BorderPrice2) × Qty, referencing C15,
                ' C20, C21, C22 and C6 with start column 1. Continuing the example with price 20,
                ' border costs 0.6 and 0.72 and quantity 2: (8.64 + 1.32) × 2 = 19.92.
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strTOTFormula)
                '*****************************************
                Dim dArea As Double
                'METRI QUADRI PER UN REGNO
                dArea = cPannello.L * cPannello.H / 1000000 * iQty

                ' The summary area is computed in code, not read from the sheet, and already
                ' includes the quantity: two 600 × 720 panels add 0.864. Panels share a summary
                ' entry only when material name, type and thickness all match.
                m_cListByMaterial.AddPanel(cPannello.Materiale, cPannello.MaterialType, dArea, cPannello.S)
                iRow = iRow + 1

            Catch ex As Exception

            End Try

        ElseIf IsShapeAGenericPanel(objTShape.instanceshape) Then

            'RISALGO AL TIZIO IZELEMENT
            Dim cIZPanel As interop.ValvaVik.IZElement
            ' Generic panel branch, with the same ID code, quantity, price, border slot and
            ' formula rules as the standard branch. It has no cover-borders toggle and puts no
            ' sub-cabinet name in the type text.
            cIZPanel = XFormTShapeToIZElement(objTShape)
            Dim IZPart As interop.ValvaVik.IZPart
            IZPart = CType(cIZPanel, interop.ValvaVik.IZPart)

            Dim iQty As Integer = 1

            Dim cIZPropMgr As interop.ValvaVik.IZCustomPropMgr
            Dim strIdCode As String = ""
            cIZPropMgr = cIZPanel.CustomPropMgr

            Try
                strIdCode = cIZPropMgr.GetValueByName("GARDENIA_IDCODE")
            Catch ex As Exception
                'NON PRENDE IL CODE
            End Try


            Try

                If IZPart.UseUserSetBOMQuantity Then iQty = IZPart.UserSetBOMQuantity
                Dim cPannello As Generic
                ' The Generic object fills the same roles as Pannello in the standard branch.
                ' GetCoverBordersInfo runs before any price or border value is read from it.
                cPannello = New Generic(cIZPanel, objTShape.instanceshape)
                cPannello.GetCoverBordersInfo()

                Dim dblMatPanPrice As Double = Val(GetMaterialPriceFromExcel(cPannello.MaterialType))
                If dblMatPanPrice = 0 Then
                    dblMatPanPrice = cPannello.UnitPrice
                End If

                'Bordatura
                Dim dblBorderPrice1 As Double = 0
                Dim dblBorderPrice2 As Double = 0
                Dim dblBorderPrice3 As Double = 0
                Dim dblBorderPrice4 As Double = 0

                Dim strBorderMat1 As String = ""
                Dim strBorderMat2 As String = ""
                Dim strBorderMat3 As String = ""
                Dim strBorderMat4 As String = ""

                Try
                    If cPannello.BordersCount > 0 Then
                        For idxBorder As Integer = 0 To cPannello.Borders.Length - 2
                            Dim cBorder As Border
                            cBorder = cPannello.Borders(idxBorder)
                            If cBorder.AreSettingsValid And cBorder.IsActive Then
                                Select Case cBorder.BorderID

                                    Case 1

                                        dblBorderPrice1 = cBorder.UnitPrice
                                        strBorderMat1 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                    Case 2

                                        dblBorderPrice2 = cBorder.UnitPrice
                                        strBorderMat2 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                    Case 3

                                        dblBorderPrice3 = cBorder.UnitPrice
                                        strBorderMat3 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                    Case 4

                                        dblBorderPrice4 = cBorder.UnitPrice
                                        strBorderMat4 = cBorder.MaterialType

                                        Dim dblLen1 As Double
                                        Dim dblS1 As Double
                                        cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                        m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                End Select
                            End If
                        Next
                    End If
                Catch ex As Exception
                    'Non prende nessuna bordatura
                End Try


                Dim dblBorderPriceTmp2 As Double
                If strBorderMat1 <> "" Then
                    dblBorderPriceTmp2 = Val(GetMaterialPriceFromExcel(strBorderMat1))
                    If dblBorderPriceTmp2 > 0 Then
                        dblBorderPrice1 = dblBorderPriceTmp2
                    End If
                End If

                Dim dblBorderPriceTmp As Double
                If strBorderMat2 <> "" Then
                    dblBorderPriceTmp = Val(GetMaterialPriceFromExcel(strBorderMat2))
                    If dblBorderPriceTmp > 0 Then
                        dblBorderPrice2 = dblBorderPriceTmp
                    End If
                End If

                If strBorderMat3 <> "" Then
                    Dim dblBorderPriceTmp1 As Double
                    dblBorderPriceTmp1 = Val(GetMaterialPriceFromExcel(strBorderMat3))
                    If dblBorderPriceTmp1 > 0 Then
                        dblBorderPrice3 = dblBorderPriceTmp1
                    End If
                End If

                If strBorderMat4 <> "" Then
                    Dim dblBorderPriceTmp3 As Double
                    dblBorderPriceTmp3 = Val(GetMaterialPriceFromExcel(strBorderMat4))
                    If dblBorderPriceTmp3 > 0 Then
                        dblBorderPrice4 = dblBorderPriceTmp3
                    End If
                End If

                Dim strSpaceIndent As String = ""
                If iSpaceIndent > 0 Then
                    strSpaceIndent = Space(iSpaceIndent)
                End If

                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpaceIndent & My.Resources.SN_EXCEL_PANEL                'tipo
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty                                                        'qty
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strIdCode                                                  'Id Code
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = IZPart.BOMDescription                                     'Descr
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = cPannello.MaterialType                                 'Material
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L).Value = cPannello.L                                                   'L
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H).Value = cPannello.H                                                   'H
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S).Value = cPannello.S                                                   'S
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat1).Value = strBorderMat1
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat2).Value = strBorderMat2
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat3).Value = strBorderMat3
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat4).Value = strBorderMat4
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = dblMatPanPrice

                '*** BORDERS REFACTORING
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice1).Value = (dblBorderPrice2 * cPannello.Border2L + dblBorderPrice4 * cPannello.Border4L) / 1000
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice2).Value = (dblBorderPrice1 * cPannello.Border1L + dblBorderPrice3 * cPannello.Border3L) / 1000

                '*******************************************************
                cPannello.getMisuraSezionataOfPanel(0, 0, 0)
                Dim iDirectionRow As String = iRow + Val(1.ToString())

                '*** AREA CALCULUS
                Dim strAreaFormula = "=" & "(R" & iDirectionRow & "C" & iStartCol + m_iCol_L + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + m_iCol_H + 1.ToString() & ")/1000000 "
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Area).ApplyFormula(strAreaFormula)

                ' Here the row total is Area × Price plus both border costs, times the quantity.
                Dim strTOTFormula As String = "=" & "((R" & iDirectionRow & "C" & iStartCol + m_iCol_Area + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + +m_iCol_Price + 1.ToString() & ")" & " + R" & iDirectionRow & "C" & iStartCol + m_iCol_BorderPrice1 + 1.ToString() & "+ R" & iDirectionRow & "C" & iStartCol + m_iCol_BorderPrice2 + 1.ToString() & ") * R" & iDirectionRow & "C" & iStartCol + m_iCol_Qty + 1.ToString()
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strTOTFormula)


                '*****************************************
                Dim dArea As Double

                'METRI QUADRI PER UN REGNO
                dArea = cPannello.L * cPannello.H / 1000000 * iQty

                m_cListByMaterial.AddPanel(cPannello.Materiale, cPannello.MaterialType, dArea, cPannello.S)
                iRow = iRow + 1


            Catch ex As Exception

            End Try
        ElseIf IsShapeACurvedPanel(objTShape.instanceshape) Then


            ' Curved panel branch. The border columns show the texts of the Border1–Border4 custom
            ' properties instead of values from border objects, and no border lengths reach the
            ' border totals.
            Dim cIZPanel As interop.ValvaVik.IZElement = XFormTShapeToIZElement(objTShape)
            Dim IZPart As interop.ValvaVik.IZPart = CType(cIZPanel, interop.ValvaVik.IZPart)

            Dim iQty As Integer = 1

            Dim cIZPropMgr As interop.ValvaVik.IZCustomPropMgr
            Dim strIdCode As String = ""
            cIZPropMgr = cIZPanel.CustomPropMgr

            Dim bc1 As String = ""
            Dim bc2 As String = ""
            Dim bc3 As String = ""
            Dim bc4 As String = ""

            Try
                strIdCode = cIZPropMgr.GetValueByName("GARDENIA_IDCODE")
                ' All five properties are read in one Try, so the first read that fails leaves
                ' that value and every later one empty. A failing GARDENIA_IDCODE read blanks all
                ' four border columns as well.
                bc1 = cIZPropMgr.GetValueByName("Border1")
                bc2 = cIZPropMgr.GetValueByName("Border2")
                bc3 = cIZPropMgr.GetValueByName("Border3")
                bc4 = cIZPropMgr.GetValueByName("Border4")
            Catch ex As Exception
            End Try


            Try

                If IZPart.UseUserSetBOMQuantity Then iQty = IZPart.UserSetBOMQuantity
                Dim cPannello As Curved
                cPannello = New Curved(cIZPanel, objTShape.instanceshape)


                Dim dblMatPanPrice As Double = Val(GetMaterialPriceFromExcel(cPannello.MaterialType))
                If dblMatPanPrice = 0 Then
                    dblMatPanPrice = cPannello.UnitPrice
                End If

                Dim strSpaceIndent As String = ""
                If iSpaceIndent > 0 Then
                    strSpaceIndent = Space(iSpaceIndent)
                End If

                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpaceIndent & My.Resources.SN_EXCEL_PANEL                'tipo
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty                                                        'qty
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strIdCode                                                  'Id Code
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = IZPart.BOMDescription                                     'Descr
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = cPannello.MaterialType                                 'Material
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L).Value = cPannello.L                                                   'L
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H).Value = cPannello.H                                                   'H
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S).Value = cPannello.S                                                   'S
                ' The border cells hold the raw property texts, and stay empty when those
                ' properties could not be read.
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat1).Value = bc1
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat2).Value = bc2
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat3).Value = bc3
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat4).Value = bc4
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = dblMatPanPrice

                Dim iDirectionRow As String = iRow + Val(1.ToString())

                ' Total = L × H / 1000000 × Price × Qty. No Area cell and no border cost cells
                ' are written for curved panels.
                Dim strTOTFormula As String = "=" & "(R" & iDirectionRow & "C" & iStartCol + m_iCol_L + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + m_iCol_H + 1.ToString() & ")/1000000" & " * R" & iDirectionRow & "C" & iStartCol + +m_iCol_Price + 1.ToString() & " * R" & iDirectionRow & "C" & iStartCol + m_iCol_Qty + 1.ToString()
                cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strTOTFormula)


                '*****************************************
                Dim dArea As Double

                'METRI QUADRI PER UN REGNO
                dArea = cPannello.L * cPannello.H / 1000000 * iQty

                ' Curved panels still add L × H / 1000000 × Qty to the material totals, under the
                ' same key as the other kinds.
                m_cListByMaterial.AddPanel(cPannello.Materiale, cPannello.MaterialType, dArea, cPannello.S)
                iRow = iRow + 1


            Catch ex As Exception

            End Try

        End If
    End Sub


    ''' <summary>
    ''' Writes a row for a panel inside a top assembly, following the standard branch of
    ''' SetEXCELPanelData. The L and H cells, however, come from the OKE_PAN_L and OKE_PAN_H custom
    ''' properties, so the sheet's Area and Total formulas use those values. The material summary
    ''' still uses the panel object's own L and H.
    ''' </summary>
    Private Sub SetEXCELTopPanelData(cWorkSheet As Worksheet, objTShape As Object, iStartCol As Integer, ByRef iRow As Integer, iSpaceIndent As Integer, strSubCabinetName As String)

        'RISALGO AL TIZIO IZELEMENT
        Dim cIZPanel As interop.ValvaVik.IZElement
        cIZPanel = XFormTShapeToIZElement(objTShape)
        Dim IZPart As interop.ValvaVik.IZPart
        IZPart = CType(cIZPanel, interop.ValvaVik.IZPart)

        Dim iQty As Integer = 1

        Dim cIZPropMgr As interop.ValvaVik.IZCustomPropMgr
        Dim strIdCode As String = ""
        cIZPropMgr = cIZPanel.CustomPropMgr

        Try
            strIdCode = cIZPropMgr.GetValueByName("GARDENIA_IDCODE")
        Catch ex As Exception
            'NON PRENDE IL CODE
        End Try

        Try

            If IZPart.UseUserSetBOMQuantity Then iQty = IZPart.UserSetBOMQuantity

            Dim cPannello As Pannello
            cPannello = New Pannello(cIZPanel, objTShape.instanceshape)

            Dim bCoverBorders As Boolean = False
            Try
                bCoverBorders = cPannello.GetCoverBordersForBOM
            Catch ex As Exception
                'Non prende nessuna bordatura
            End Try

            Dim dblMatPanPrice As Double = Val(GetMaterialPriceFromExcel(cPannello.MaterialType))
            If dblMatPanPrice = 0 Then
                dblMatPanPrice = cPannello.UnitPrice
            End If

            'Bordatura
            Dim dblBorderPrice1 As Double = 0
            Dim dblBorderPrice2 As Double = 0
            Dim dblBorderPrice3 As Double = 0
            Dim dblBorderPrice4 As Double = 0

            Dim strBorderMat1 As String = ""
            Dim strBorderMat2 As String = ""
            Dim strBorderMat3 As String = ""
            Dim strBorderMat4 As String = ""

            Try
                If cPannello.BordersCount > 0 Then
                    For idxBorder As Integer = 0 To cPannello.Borders.Length - 2
                        Dim cBorder As Border
                        cBorder = cPannello.Borders(idxBorder)
                        If cBorder.AreSettingsValid And cBorder.IsActive Then
                            Select Case cBorder.BorderID

                                Case 1

                                    dblBorderPrice1 = cBorder.UnitPrice
                                    strBorderMat1 = cBorder.MaterialType

                                    Dim dblLen1 As Double
                                    Dim dblS1 As Double
                                    cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                    m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                Case 2

                                    dblBorderPrice2 = cBorder.UnitPrice
                                    strBorderMat2 = cBorder.MaterialType

                                    Dim dblLen1 As Double
                                    Dim dblS1 As Double
                                    cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                    m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                Case 3

                                    dblBorderPrice3 = cBorder.UnitPrice
                                    strBorderMat3 = cBorder.MaterialType

                                    Dim dblLen1 As Double
                                    Dim dblS1 As Double
                                    cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                    m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                                Case 4

                                    dblBorderPrice4 = cBorder.UnitPrice
                                    strBorderMat4 = cBorder.MaterialType

                                    Dim dblLen1 As Double
                                    Dim dblS1 As Double
                                    cBorder.getMisuraSezionataOfBorder(dblLen1, dblS1)
                                    m_cListMatBorders.AddBorder(cPannello.Materiale, cBorder.Materiale, cBorder.MaterialType, cBorder.Thickness, dblLen1)

                            End Select
                        End If
                    Next
                End If
            Catch ex As Exception
                'Non prende nessuna bordatura
            End Try


            If bCoverBorders Then
                cPannello.SetFeaturesSuppressedState(True)
                cPannello.SetFeaturesSuppressedState(False)
            End If


            Dim dblBorderPriceTmp2 As Double
            If strBorderMat1 <> "" Then
                dblBorderPriceTmp2 = Val(GetMaterialPriceFromExcel(strBorderMat1))
                If dblBorderPriceTmp2 > 0 Then
                    dblBorderPrice1 = dblBorderPriceTmp2
                End If
            End If

            Dim dblBorderPriceTmp As Double
            If strBorderMat2 <> "" Then
                dblBorderPriceTmp = Val(GetMaterialPriceFromExcel(strBorderMat2))
                If dblBorderPriceTmp > 0 Then
                    dblBorderPrice2 = dblBorderPriceTmp
                End If
            End If

            If strBorderMat3 <> "" Then
                Dim dblBorderPriceTmp1 As Double
                dblBorderPriceTmp1 = Val(GetMaterialPriceFromExcel(strBorderMat3))
                If dblBorderPriceTmp1 > 0 Then
                    dblBorderPrice3 = dblBorderPriceTmp1
                End If
            End If

            If strBorderMat4 <> "" Then
                Dim dblBorderPriceTmp3 As Double
                dblBorderPriceTmp3 = Val(GetMaterialPriceFromExcel(strBorderMat4))
                If dblBorderPriceTmp3 > 0 Then
                    dblBorderPrice4 = dblBorderPriceTmp3
                End If
            End If

            Dim dblPanL As Double
            Dim dblPanH As Double

            Dim cIZPMgr As interop.ValvaVik.IZCustomPropMgr = cIZPanel.CustomPropMgr()
            ' The property text is converted to Double on assignment, following the current
            ' culture's number format. A value that cannot be converted raises before any cell is
            ' written; the outer Catch ends the method, leaving iRow unchanged.
            dblPanL = cIZPMgr.GetValueByName("OKE_PAN_L")
            dblPanH = cIZPMgr.GetValueByName("OKE_PAN_H")

            Dim strSpaceIndent As String = ""
            If iSpaceIndent > 0 Then
                strSpaceIndent = Space(iSpaceIndent)
            End If

            If strSubCabinetName <> "" Then strSubCabinetName = "<" & strSubCabinetName & ">"

            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpaceIndent & strSubCabinetName & My.Resources.SN_EXCEL_PANEL                'tipo
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty                                                                            'qty
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strIdCode                                                                      'Id Code
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = IZPart.BOMDescription                                                         'Descr
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = cPannello.MaterialType                                                     'Material
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L).Value = dblPanL                                                                           'L
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H).Value = dblPanH                                                                           'H
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S).Value = cPannello.S                                                                       'S
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat1).Value = strBorderMat1
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat2).Value = strBorderMat2
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat3).Value = strBorderMat3
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderMat4).Value = strBorderMat4
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Price).Value = dblMatPanPrice


            '*** BORDERS REFACTORING
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice1).Value = (dblBorderPrice2 * cPannello.Border2L + dblBorderPrice4 * cPannello.Border4L) / 1000
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_BorderPrice2).Value = (dblBorderPrice1 * cPannello.Border1L + dblBorderPrice3 * cPannello.Border3L) / 1000
            '*****************************************
            Dim iDirectionRow As String = iRow + Val(1.ToString())

            Dim strAreaFormula = "=" & "((R" & iDirectionRow & "C" & iStartCol + m_iCol_L + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + m_iCol_H + 1.ToString() & ")/1000000) "
            ' The area is computed from the OKE_PAN_L and OKE_PAN_H values written just above. It
            ' can therefore differ from the summary area added below, which uses the panel
            ' object's dimensions.
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Area).ApplyFormula(strAreaFormula)


            Dim strTOTFormula As String = "=" & "((R" & iDirectionRow & "C" & iStartCol + m_iCol_Area + 1.ToString() & "*" & " R" & iDirectionRow & "C" & iStartCol + +m_iCol_Price + 1.ToString() & ") + R" & iDirectionRow & "C" & iStartCol + m_iCol_BorderPrice1 + 1.ToString() & "+ R" & iDirectionRow & "C" & iStartCol + m_iCol_BorderPrice2 + 1.ToString() & ") * R" & iDirectionRow & "C" & iStartCol + m_iCol_Qty + 1.ToString()
            cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Total).ApplyFormula(strTOTFormula)

            Dim dArea As Double

            'METRI QUADRI PER UN REGNO
            dArea = cPannello.L * cPannello.H / 1000000 * iQty

            ' The summary area comes from the panel object, not from the OKE_PAN values shown in
            ' the row.
            m_cListByMaterial.AddPanel(cPannello.Materiale, cPannello.MaterialType, dArea, cPannello.S)
            iRow = iRow + 1

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Shows a save dialog preset with the suggested path and returns the chosen path, or an empty
    ''' string when the user cancels. With a suggestion, the dialog opens in the suggestion's
    ''' folder. Without one, RestoreDirectory is set so the dialog restores the process's current
    ''' directory when it closes.
    ''' </summary>
    Private Function SelectFileExcelToSave(strSuggestedFile As String) As String
        Dim strRes As String = ""

        Dim cSaveFileDialog As New SaveFileDialog
        cSaveFileDialog.FileName = strSuggestedFile
        If strSuggestedFile <> "" Then
            cSaveFileDialog.RestoreDirectory = False
            cSaveFileDialog.InitialDirectory = Path.GetDirectoryName(strSuggestedFile)
        Else
            cSaveFileDialog.RestoreDirectory = True
        End If

        cSaveFileDialog.Title = "Jalsario Cabinet BOM - Select XLS file to save"
        cSaveFileDialog.Filter = "All Excel Files (*.xlsx; *.xls; *.xlsm)|*.xlsx;*.xls;*.xlsm|Excel 2007-2010 Files(*.xlsx)|*.xlsx|Excel 97-2003 Files(*.xls)|*.xls|Excel Macro Files(*.xlsm)|*.xlsm"
        If cSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            strRes = cSaveFileDialog.FileName
        End If

        Return strRes
    End Function

    ''' <summary>
    ''' Replaces every character that is invalid in file names with an underscore; for example, a
    ''' page named A/B.xlsx becomes A_B.xlsx. Only a bare name is passed here, so path separators
    ''' are replaced as well.
    ''' </summary>
    Private Function VerifyFileName(strName As String) As String
        Dim strTestName As String = strName

        Dim invalidChars As Char() = System.IO.Path.GetInvalidFileNameChars()
        For I As Integer = 0 To invalidChars.Length - 1
            strTestName = strTestName.Replace(invalidChars(I), "_")
        Next

        Return strTestName
    End Function

    ''' <summary>
    ''' Loads the first worksheet of the hardware price list, Hardware\HWCList.xlsx under the
    ''' library folder, and of the material price list, MaterialCList.xlsx under the panel folder.
    ''' Each field is reset to Nothing first, so a missing or unreadable file leaves lookups empty
    ''' instead of reusing an earlier export's sheet. Files are opened read-only with
    ''' FileShare.ReadWrite, so loading still works while another program holds the list open for
    ''' writing.
    ''' </summary>
    Private Sub SetExcelWSheetPrices()
        'CREA IL WORKSHEET DELLE LISTE DEI PREZZI
        'HWCLIST.XLSX\ WorkSheet(0) 
        m_cWorkSheetHWPrices = Nothing

        Dim strPath As String = GetLibraryFolder()
        If strPath <> "" Then
            ' The path works with or without a trailing backslash, since one is added only when
            ' missing.
            If strPath.EndsWith("\") = False Then strPath = strPath & "\"
            strPath = strPath & "Hardware\"
            Dim strFile As String = strPath & "HWCList.xlsx"
            If File.Exists(strFile) Then
                Dim cWorbook As Workbook = Nothing
                Try
                    Using fStream As New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        cWorbook = Workbook.Load(fStream)
                    End Using
                    ' Only worksheet 0 is used; any other sheets in the list are ignored.
                    m_cWorkSheetHWPrices = cWorbook.Worksheets(0)
                Catch ex As Exception

                End Try
            End If
        End If


        'Setta il WorkSheet
        'MATERIALCLIST.XLSX\ WorkSheet(0) 
        m_cWorkSheetMaterialPrices = Nothing
        Dim pathPanels As String = GetPanelFolder()
        If pathPanels <> "" Then
            If pathPanels.EndsWith("\") = False Then pathPanels = pathPanels & "\"
            Dim strFilePanels As String = pathPanels & "MaterialCList.xlsx"

            If File.Exists(strFilePanels) Then
                Dim cWorbook As Workbook = Nothing
                Try
                    Using fStream As New FileStream(strFilePanels, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        cWorbook = Workbook.Load(fStream)
                    End Using
                    m_cWorkSheetMaterialPrices = cWorbook.Worksheets(0)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Looks up the material type in column 0 of the material sheet, starting at zero-based row 1
    ''' so a heading in row 0 is skipped. It returns the next column's value as text, with commas
    ''' turned into points. The match ignores case and surrounding spaces. The scan ends at the
    ''' first match or after 100 consecutive empty cells, so shorter gaps are crossed. No sheet, no
    ''' match or an empty price cell returns an empty string, which callers read as 0 through Val.
    ''' </summary>
    Private Function GetMaterialPriceFromExcel(strMaterialType As String) As String
        Dim strRes As String = ""
        Dim strTemp As String = ""

        'Cerca all'interno della lista excelsheet
        Dim iRowIndex As Integer = 0
        Dim strMaterial As String = ""

        If m_cWorkSheetMaterialPrices Is Nothing = False Then
            Try
                Dim iCount As Integer = 0
                Dim iIndex As Integer = 1
                Dim strValue As String = ""
                Dim oIndex As Object = 0
                strMaterial = ""

                Do
                    Dim oValue As Object = m_cWorkSheetMaterialPrices.Rows(iIndex).Cells(CType(oIndex, Integer)).Value
                    If oValue Is Nothing Then
                        iCount = iCount + 1
                    Else
                        iCount = 0
                        strValue = oValue.ToString()
                        If strValue.Trim.ToUpper = strMaterialType.Trim.ToUpper Then
                            Dim oPrice As Object = m_cWorkSheetMaterialPrices.Rows(iIndex).Cells(oIndex + 1).Value
                            strTemp = oPrice.ToString().Replace(",", ".")

                            strMaterial = strTemp

                            strRes = strMaterial
                            Exit Do
                        End If
                    End If
                    iIndex = iIndex + 1
                Loop While iCount < 100
            Catch ex As Exception

            End Try
        End If


        Return strRes
    End Function

    ''' <summary>
    ''' Same lookup as GetMaterialPriceFromExcel, run on the hardware sheet and keyed by part
    ''' number. When that sheet was not loaded, the first access raises inside the Try and the
    ''' result is an empty string.
    ''' </summary>
    Private Function GetHWPriceFromExcelSheet(strPN As String) As String
        Dim strRes As String = ""
        Dim strTemp As String = ""
        Try
            Dim iCount As Integer = 0
            Dim iIndex As Integer = 1
            Dim strValue As String = ""
            Dim oIndex As Object = 0 'Col
            strValue = ""

            Do
                Dim oValue As Object = m_cWorkSheetHWPrices.Rows(iIndex).Cells(CType(oIndex, Integer)).Value
                If oValue Is Nothing Then
                    iCount = iCount + 1
                Else
                    iCount = 0
                    strValue = oValue.ToString()
                    If strValue.Trim.ToUpper = strPN.Trim.ToUpper Then
                        Dim oPrice As Object = m_cWorkSheetHWPrices.Rows(iIndex).Cells(oIndex + 1).Value
                        strTemp = oPrice.ToString().Replace(",", ".")
                        Exit Do
                    End If
                End If
                If iCount > 100 Then
                    Exit Function
                End If
                iIndex = iIndex + 1
            Loop While iCount < 100

        Catch ex As Exception

        End Try

        strRes = strTemp
        Return strRes
    End Function

    ''' <summary>
    ''' One merged hardware line holding quantity, part number, description, element name and unit
    ''' price. It is a class, so PopulateHWList can raise the quantity of an item already in the
    ''' list in place.
    ''' </summary>
    Private Class HWData
        Private m_iQty As Integer
        Private m_dblPrice As Double
        Private m_strCode As String
        Private m_strDescr As String
        Private m_strName As String
        Public Property Quantity As Integer
            Get
                Return m_iQty
            End Get
            Set(value As Integer)
                m_iQty = value
            End Set
        End Property
        Public Property Price As Double
            Get
                Return m_dblPrice
            End Get
            Set(value As Double)
                m_dblPrice = value
            End Set
        End Property
        Public Property Code As String
            Get
                Return m_strCode
            End Get
            Set(value As String)
                m_strCode = value
            End Set
        End Property
        Public Property Description As String
            Get
                Return m_strDescr
            End Get
            Set(value As String)
                m_strDescr = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return m_strName
            End Get
            Set(value As String)
                m_strName = value
            End Set
        End Property
        Public Sub New(iQty As Integer, strCode As String, strDescr As String, strName As String, dblPrice As Double)
            m_iQty = iQty
            m_dblPrice = dblPrice
            m_strCode = strCode
            m_strDescr = strDescr
            m_strName = strName
        End Sub
    End Class

    ''' <summary>
    ''' Sums panel areas by material name, type and thickness. The key joins the three with
    ''' underscores and formats the thickness with ToString, so name A, type B and thickness 18 give
    ''' the key A_B_18.
    ''' </summary>
    Private Class PanelsByMaterial
        Private m_cList As Dictionary(Of String, Panels)
        Public ReadOnly Property MaterialList As Dictionary(Of String, Panels)
            Get
                Return m_cList
            End Get
        End Property
        Public Sub New()
            m_cList = New Dictionary(Of String, Panels)
        End Sub
        Public Sub AddPanel(strMatName As String, strMatType As String, dblArea As Double, dblS As Double)
            Dim strHashKey As String = strMatName & "_" & strMatType & "_" & dblS.ToString()

            If m_cList.ContainsKey(strHashKey) Then
                Dim cPanels As Panels = m_cList(strHashKey)
                ' Panels is a class, so adding to the fetched entry updates the stored total
                ' without re-adding it.
                cPanels.Material_Area += dblArea
            Else
                Dim cPanels As New Panels(strMatName, strMatType, dblArea, dblS)
                m_cList.Add(strHashKey, cPanels)
            End If
        End Sub

        ''' <summary>
        ''' One summary row of the material section; only its area changes after creation.
        ''' </summary>
        Public Class Panels

            Private m_dblArea As Double
            Private m_dblS As Double
            Private m_strMaterial As String
            Private m_strMatType As String

            Public ReadOnly Property Material As String
                Get
                    Return m_strMaterial
                End Get
            End Property
            Public ReadOnly Property MaterialType As String
                Get
                    Return m_strMatType
                End Get
            End Property
            Public ReadOnly Property Material_S As Double
                Get
                    Return m_dblS
                End Get
            End Property
            Public Property Material_Area As Double
                Get
                    Return m_dblArea
                End Get
                Set(value As Double)
                    m_dblArea = value
                End Set
            End Property


            Public Sub New(strMatName As String, strMatType As String, dblArea As Double, dblS As Double)
                m_strMaterial = strMatName
                m_strMatType = strMatType
                m_dblArea = dblArea
                m_dblS = dblS
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Keeps two tallies of border length from the same AddBorder calls. MaterialList groups by
    ''' border material, type and thickness, and MaterialByPanel groups additionally by panel
    ''' material. Example: 600 of border B on a panel of material P and 600 of B on material Q give
    ''' one MaterialList entry of 1200 and two MaterialByPanel entries of 600 each.
    ''' </summary>
    Private Class BordersByMaterial
        Private m_cListMat As Dictionary(Of String, Borders)
        Private m_cListPan As Dictionary(Of String, Borders)
        Public ReadOnly Property MaterialList As Dictionary(Of String, Borders)
            Get
                Return m_cListMat
            End Get
        End Property

        Public ReadOnly Property MaterialByPanel As Dictionary(Of String, Borders)
            Get
                Return m_cListPan
            End Get
        End Property

        Public Sub New()
            m_cListMat = New Dictionary(Of String, Borders)
            m_cListPan = New Dictionary(Of String, Borders)
        End Sub

        Public Sub AddBorder(strPanelMat As String, strMatName As String, strMatType As String, dblS As Double, dLen As Double)
            'Creo la chiave
            Dim strHashKey As String = strMatName & "_" & strMatType & "_" & dblS.ToString()

            ' An entry created here keeps the panel material of the first call that created it,
            ' although the border section does not print that column.
            If m_cListMat.ContainsKey(strHashKey) Then
                Dim cBorders As Borders = m_cListMat(strHashKey)
                cBorders.Material_Length += dLen
            Else
                Dim cBorders As New Borders(strPanelMat, strMatName, strMatType, dblS, dLen)
                m_cListMat.Add(strHashKey, cBorders)
            End If

            ' Adding the panel material to the key splits the same border material into separate
            ' entries, one per panel material.
            Dim strHashKeyPanel As String = strPanelMat & "_" & strMatName & "_" & strMatType & "_" & dblS.ToString()
            If m_cListPan.ContainsKey(strHashKeyPanel) Then
                Dim cBorders As Borders = m_cListPan(strHashKeyPanel)
                cBorders.Material_Length += dLen
            Else
                Dim cBorders As New Borders(strPanelMat, strMatName, strMatType, dblS, dLen)
                m_cListPan.Add(strHashKeyPanel, cBorders)
            End If
        End Sub

        ''' <summary>
        ''' One border summary row; only its length grows after creation, and it is divided by 1000
        ''' when written to the sheet.
        ''' </summary>
        Public Class Borders

            Private m_dblLen As Double
            Private m_dblS As Double
            Private m_strMaterial As String
            Private m_strMatType As String
            Private m_strMatPanel As String

            Public ReadOnly Property MaterialPanel As String
                Get
                    Return m_strMatPanel
                End Get
            End Property

            Public ReadOnly Property Material As String
                Get
                    Return m_strMaterial
                End Get
            End Property
            Public ReadOnly Property MaterialType As String
                Get
                    Return m_strMatType
                End Get
            End Property
            Public ReadOnly Property Material_S As Double
                Get
                    Return m_dblS
                End Get
            End Property
            Public Property Material_Length As Double
                Get
                    Return m_dblLen
                End Get
                Set(value As Double)
                    m_dblLen = value
                End Set
            End Property

            Public Sub New(strMatPanel As String, strMatName As String, strMatType As String, dblS As Double, dblLen As Double)
                m_strMatPanel = strMatPanel
                m_strMaterial = strMatName
                m_strMatType = strMatType
                m_dblLen = dblLen
                m_dblS = dblS

            End Sub
        End Class
    End Class


    ''' <summary>
    ''' Recupera le proprieta del documento
    ''' </summary>
    Private Function GetDocumentProperty(strProperty As String) As String

        Dim cIZDoc As interop.ValvaVik.IZDoc
        Dim cIZCustomDocPropertiesMgr As interop.ValvaVik.IZCustomDocPropertiesMgr
        Dim strRes As String = ""

        ' Reads from the active document of the base application captured by ICPage, so
        ' placeholders take that document's properties. Tokens are compared case-sensitively, so
        ' $title is not recognised and its cell is blanked.
        cIZDoc = m_cIZBaseApp.ActiveDoc
        cIZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        ' Maps template tokens to the GARDENIA custom document properties. Any other token returns
        ' "" and blanks its cell.
        Select Case strProperty
            Case "$Title"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIATitle")
            Case "$Project"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIAProject")
            Case "$Revision"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIARevision")
            Case "$Version"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIAVersion")
            Case "$Author"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIAAuthor")
            Case "$State"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIAState")
            Case "$Date"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIADate")
            Case "$Description"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIADescription")
            Case "$CodeProduction"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIACodeProduction")
            Case "$CodeClient"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIACodeClient")
            Case "$Client"
                strRes = cIZCustomDocPropertiesMgr.Item("GARDENIAClient")

            Case Else

        End Select

        Return strRes

    End Function

End Class
