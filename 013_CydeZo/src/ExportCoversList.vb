' Exports a spreadsheet of panel covers for the checked nodes of a tree. StartExportCoversList
' builds a default file name from the page and asks the user for a path. It then loads an optional
' material price sheet into a field and passes the path and root node to ExportBOMCovers. That
' method opens a seed workbook or a blank one. Its worksheet overload fills placeholders, finds
' the start cell, writes titles and walks the checked cabinet nodes, recursing through drawer and
' door assemblies into SetEXCELPanelData, which writes one row per active cover. Column offsets,
' the start cell, the running counter and the price sheet are fields these methods share, so
' ICPage must be set before an export starts.
Imports GARDENIAPannello

Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinTree

Imports interop.ValvaVik
Imports DordaTra

Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Keeps the page and application set through ICPage across exports. The other fields are
''' reassigned on every run by SetExcelWSheetPrices and by the worksheet overload of
''' ExportBOMCovers.
''' </summary>
Public Class ExportCoversList

    ''' <summary>
    ''' Late-bound page object. StartExportCoversList reads its name for the default file name, and
    ''' ICPage reads its Application to find the application interface.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Application interface used for ActiveDoc, both for the output folder and for the document
    ''' properties that replace "$" placeholders. It keeps its previous value when ICPage finds no
    ''' application object.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' First worksheet of MaterialCList.xlsx from the panel folder, or Nothing when that file is
    ''' absent or fails to load. Only GetMaterialPriceFromExcel reads it.
    ''' </summary>
    Private m_cWorkSheetMaterialPrices As Worksheet


    ''' <summary>
    ''' Zero-based row and column of the title row. They default to row 5, column 0 and are replaced
    ''' by the position of a "startbom" cell when the seed sheet has one.
    ''' </summary>
    Private m_iStartRow As Integer
    Private m_iStartCol As Integer

    ''' <summary>
    ''' Column offsets added to m_iStartCol, so titles and data rows share one layout. For example,
    ''' a "startbom" marker in column C (index 2) puts the code column at 2 + 1 = 3, which is column
    ''' D.
    ''' </summary>
    Private m_iCol_Cnt As Integer
    Private m_iCol_Type As Integer
    Private m_iCol_Code As Integer
    Private m_iCol_Descr As Integer
    Private m_iCol_Material As Integer

    Private m_iCol_Qty As Integer
    Private m_iCol_L1 As Integer
    Private m_iCol_H1 As Integer
    Private m_iCol_S1 As Integer
    Private m_iCol_Vena As Integer

    ''' <summary>
    ''' The LL and HL columns receive the sectioned cover sizes, while L1 and H1 receive the panel's
    ''' own L and H.
    ''' </summary>
    Private m_iCol_LL As Integer
    Private m_iCol_HL As Integer
    Private m_iCol_TollL As Integer
    Private m_iCol_TollH As Integer
    Private m_iCol_Price As Integer

    Private m_iCol_CabName As Integer

    ''' <summary>
    ''' One-based running number written in the Cnt column. It is reset to 1 per export and grows by
    ''' one for every cover row across all cabinets and loose panels.
    ''' </summary>
    Private m_iCounter As Integer

    ''' <summary>
    ''' Sets nothing. ICPage has to be assigned afterwards, because StartExportCoversList reads the
    ''' page and application fields directly.
    ''' </summary>
    Public Sub New()
        ' costruttore di default
    End Sub

    ''' <summary>
    ''' Stores the page, then resolves the application interface from one of two late-bound
    ''' properties of its Application object.
    ''' </summary>
    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            m_objPage = value

            ' A missing late-bound member raises an error. Resuming leaves obj as Nothing, so the
            ' second property is tried and the Nothing check below still runs.
            On Error Resume Next


            ' The first property is preferred. The second is read only when the first yields
            ' Nothing or raises.
            Dim obj As Object = m_objPage.Application.ZIronCADApp
            If obj Is Nothing Then obj = m_objPage.Application.ZInovateApp

            ' When neither property gives an object, m_cIZBaseApp keeps whatever value it held
            ' before this assignment.
            If obj Is Nothing Then
                Exit Property
            End If

            ' Under On Error Resume Next, a failed cast is also skipped silently and leaves the
            ' field unchanged.
            m_cIZBaseApp = CType(obj, IZBaseApp)

        End Set
    End Property


    ''' <summary>
    ''' cNode is the root whose direct children are cabinet or loose-panel nodes. Nothing is written
    ''' unless the user confirms a path in the save dialog.
    ''' </summary>
    Public Sub StartExportCoversList(ByVal cNode As UltraTreeNode)

        ' costruire il nome del file (lo si fa a partire da qello del DOC)
        Dim strFile As String = m_objPage.name

        ' Replace removes every ".ics" in the name, not only a trailing one. For example,
        ' "Kitchen.ics" becomes "Kitchen_Covers.xlsx".
        strFile = strFile.Replace(".ics", "")
        strFile += "_Covers.xlsx"
        ' The whole name is cleaned, so any path separator inside the page name also turns into an
        ' underscore.
        strFile = VerifyFileName(strFile)

        ' costruisce il nome del file XLS
        Dim strFolder As String = Path.GetDirectoryName(m_cIZBaseApp.ActiveDoc.Name)

        ' The folder comes from the active document's name. When that name has no directory part
        ' the folder stays empty and the suggestion is a bare file name.
        If strFolder <> "" Then strFolder += "\"
        Dim strExcelFile As String = strFolder + strFile
        ' chiede/richiede un file di output
        Dim strAuxFile As String = SelectFileExcelToSave(strExcelFile)
        ' An empty string means the dialog was cancelled, and nothing else happens.
        If strAuxFile <> "" Then
            ' The price sheet must be loaded before filling, because the generic-panel branch of
            ' SetEXCELPanelData looks up prices through this field.
            SetExcelWSheetPrices()
            ExportBOMCovers(strAuxFile, cNode)
        End If

    End Sub

    ''' <summary>
    ''' Builds the workbook from the first SeedCoversList.* file in the cabinet folder, or from a
    ''' blank workbook when there is none or it fails to load. The seed's format decides the saved
    ''' extension. Any error outside the inner handlers is shown in a message.
    ''' </summary>
    Private Sub ExportBOMCovers(ByVal strXSLFile As String, ByVal cMainNode As UltraTreeNode)

        ' The outer handler catches failures outside the seed load and the save, such as
        ' Directory.GetFiles raising when the cabinet folder cannot be read.
        Try

            Dim strXSLSeedFileToLoad As String = ""

            Dim cWorkBook As Workbook = Nothing

            'apertura del file XLS seed (SeedCoversList.*) dalla cartella dei cabinet
            Dim arrSeedFiles As String() = Directory.GetFiles(Utils.GetCabinetFolder, "SeedCoversList.*")
            ' Only the first entry returned by Directory.GetFiles is used when several seed files
            ' match the pattern.
            If arrSeedFiles.Length > 0 Then

                strXSLSeedFileToLoad = arrSeedFiles(0)

                Try

                    ' sposta il file nella cartella di temp
                    Dim strTempSeedFile As String = Path.GetTempPath + "\" + Path.GetFileName(strXSLSeedFileToLoad)
                    ' The seed is copied over any earlier temp copy and loaded from there. The
                    ' file in the cabinet folder is only read; the save goes to strXSLFile.
                    File.Copy(strXSLSeedFileToLoad, strTempSeedFile, True)

                    ' Workbook.Load detects the format from the file, and CurrentFormat then
                    ' reports it for the extension check below.
                    cWorkBook = Workbook.Load(strTempSeedFile)

                    ' assicura che si salvi il file con la parte relativa al tipo di formato del files end che quindi, se cambia fa cambiare
                    ' anche l'estensione
                    Dim ext As String = Path.GetExtension(strXSLFile)
                    ' The seed's format wins over the user's choice. If the user picked "Out.xls"
                    ' and the seed is Excel2007, the file is saved as "Out.xlsx", and that path is
                    ' also the one opened afterwards.
                    Select Case cWorkBook.CurrentFormat

                        Case WorkbookFormat.Excel2007
                            ' verifica se l'estensione è corretta
                            If ext.ToLower <> ".xlsx" Then
                                strXSLFile = Path.ChangeExtension(strXSLFile, ".xlsx")
                            End If

                        Case WorkbookFormat.Excel2007MacroEnabled
                            ' verifica se l'estensione è corretta
                            If ext.ToLower <> ".xlsm" Then
                                strXSLFile = Path.ChangeExtension(strXSLFile, ".xlsm")
                            End If
                        Case WorkbookFormat.Excel97To2003
                            ' verifica se l'estensione è corretta
                            If ext.ToLower <> ".xls" Then
                                strXSLFile = Path.ChangeExtension(strXSLFile, ".xls")
                            End If
                    End Select

                Catch ex As Exception
                    ' Any copy or load failure discards the seed, so a blank workbook is made from
                    ' the chosen extension instead.
                    cWorkBook = Nothing
                End Try
            End If

            Try

                Dim cTempWorkBook As Workbook = Nothing
                ' The extension match is case-sensitive. An extension such as ".XLSX" matches no
                ' case, cTempWorkBook stays Nothing, and nothing is saved or reported.
                If cWorkBook Is Nothing Then
                    Dim XLS_EXT As String = Path.GetExtension(strXSLFile)
                    Select Case XLS_EXT
                        Case ".xlsx"
                            cTempWorkBook = New Workbook(WorkbookFormat.Excel2007)
                        Case ".xlsm"
                            cTempWorkBook = New Workbook(WorkbookFormat.Excel2007MacroEnabled)
                        Case ".xls"
                            cTempWorkBook = New Workbook(WorkbookFormat.Excel97To2003)

                    End Select
                Else
                    cTempWorkBook = cWorkBook
                End If

                If Not cTempWorkBook Is Nothing Then

                    ' inizializza il foglio corrente sul primo foglio

                    cTempWorkBook.CellReferenceMode = CellReferenceMode.A1
                    ' Only the first worksheet is filled, and any other sheets in the seed are
                    ' saved unchanged. The workbook is saved and opened only when the worksheet
                    ' overload returns True. On an exception that overload shows its own message
                    ' and returns the default False.
                    Dim cWorkSheet As Worksheet = cTempWorkBook.Worksheets(0)
                    ' si occupa di caricare il worksheet con le info contenute nel nodo ricevuto come secondo parametro
                    If ExportBOMCovers(cWorkSheet, cMainNode) Then
                        'viene salvato il file nel path prescelto
                        cTempWorkBook.Save(strXSLFile)

                        'viene aperto a protezione lanciando il programma che lo gestisce
                        System.Diagnostics.Process.Start(strXSLFile)


                    End If
                End If

            Catch ex As Exception

                ' Reports errors from filling setup, saving or launching the saved file with its
                ' associated program.
                MessageBox.Show("Error Saving the MSExcelFile:" + vbCrLf + ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        Catch ex As Exception
            ' Message for failures outside the inner handler, for example while listing seed
            ' files.
            MessageBox.Show("Error exporting the covers list:" + vbCrLf + ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True after the whole sheet is written, or the default False after showing an error.
    ''' The order matters: offsets and counter are set first, then placeholders are replaced, then
    ''' the marker is found, titles are written, cabinets are processed, and loose panels come last.
    ''' </summary>
    Private Function ExportBOMCovers(ByVal cWorkSheet As Worksheet, ByVal cMainNode As UltraTreeNode) As Boolean

        Try

            'coordinate dell'offset dalla riga di inizio/colonne - per le inf specifiche di colonna
            m_iCol_Cnt = 0
            ' Fixed column order by offset: counter, code, description, material, quantity, LL,
            ' HL, S1, Vena, L1, H1, TollL, TollH, cabinet name and type. Type sits last even
            ' though the titles list it early.
            m_iCol_Code = 1
            m_iCol_Descr = 2
            m_iCol_Material = 3
            m_iCol_Qty = 4

            m_iCol_LL = 5
            m_iCol_HL = 6
            m_iCol_S1 = 7
            m_iCol_Vena = 8

            m_iCol_L1 = 9
            m_iCol_H1 = 10
            m_iCol_TollL = 11
            m_iCol_TollH = 12

            m_iCol_CabName = 13
            m_iCol_Type = 14

            ' The counter restarts at 1 for each export, so numbering does not carry over from an
            ' earlier run on the same instance.
            m_iCounter = 1

            ' cerca le cordinate della cella dove iniziare ad inserire i dati
            m_iStartRow = 5
            ' These defaults apply when no "startbom" cell exists in A1:U41. The titles then go on
            ' the sixth row from the first column.
            m_iStartCol = 0

            ' mette i dati del documento nel foglio
            FillDocumentData(cWorkSheet)
            ' Placeholder replacement changes only cells starting with "$", so it cannot remove
            ' the marker. The title row is then written on the marker's row, and the Cnt title
            ' overwrites the marker text because that offset is 0.
            GetEXCELStartCell(cWorkSheet, m_iStartCol, m_iStartRow)

            ' stampa i titoli (infostanti e campi)
            SetExcelTitles(cWorkSheet, m_iStartCol, m_iStartRow)

            ' iCurrentRow is passed ByRef to the writers, which move it down one row for each row
            ' they write.
            Dim iCurrentRow As Integer = m_iStartRow
            Dim iCurrentCol As Integer = m_iStartCol

            Dim iLastCellI As Integer = iCurrentRow + 1
            Dim iFirstCrtI As Object = iLastCellI
            Dim iLastCellJ As Integer = iLastCellI

            ' Direct children that are not group shapes are gathered here and written after all
            ' cabinets, so they appear at the bottom of the list.
            Dim arrPanels As New List(Of Object)

            Dim iNodeCab As Integer
            For iNodeCab = 0 To cMainNode.Nodes.Count - 1

                Dim cCabNode As UltraTreeNode = cMainNode.Nodes(iNodeCab)
                ' CheckedState is a CheckState value. Any non-zero value counts as true, so both
                ' Checked and Indeterminate nodes are processed.
                If cCabNode.CheckedState Then

                    ' DataKey holds the late-bound shape object for the node. Nodes without one
                    ' are skipped.
                    Dim objCabinet As Object = cCabNode.DataKey
                    If Not objCabinet Is Nothing Then

                        ' Group shapes are treated as cabinets and expanded through their child
                        ' nodes. Any other shape is a loose panel.
                        If objCabinet.instanceshape.type = EyeShapeTypes.triGroupShape Then

                            ' A cabinet whose shape passes Utils.IsPROActiveElement is skipped
                            ' with all its children. No cabinet header row is written here; only
                            ' its panels are listed, with indent 0 and no sub-cabinet name.
                            If Not Utils.IsPROActiveElement(objCabinet.instanceshape) Then

                                iLastCellI = iCurrentRow + 1
                                iLastCellJ = iLastCellI
                                ' setta le specifiche dati dei pannelli dell'armadio
                                SetEXCELChildrenData(cWorkSheet, cCabNode, iCurrentCol, iCurrentRow, 0, "")
                                iLastCellJ = iCurrentRow

                            End If

                        Else
                            ' salva il pannello che sta direttamente nel JOB
                            arrPanels.Add(objCabinet)

                        End If

                    End If

                End If

            Next

            ' stampa (se ce ne sono) i pannelli che sono direttamente nel JOB (senza essere dentro una sottoassembly
            If arrPanels.Count > 0 Then
                ' Loose panels start on the first free row after the last cabinet row and continue
                ' the same running counter.
                iLastCellI = iCurrentRow
                For iPanel As Integer = 0 To arrPanels.Count - 1
                    Dim objIZPart As Object = arrPanels(iPanel)
                    SetEXCELPanelData(cWorkSheet, objIZPart, iCurrentCol, iCurrentRow, 0, "")
                Next
                iLastCellJ = iCurrentRow
            End If

            Return True

        Catch ex As Exception
            ' Returning without a value yields False, so the caller skips saving and opening the
            ' file.
            MessageBox.Show("Error filling the covers list:" + vbCrLf + ex.Message, "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' legge le info custom del documento e le sostituisce alla stringa in cella 
    ''' </summary>
    ''' <param name="cWorkSheet"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub FillDocumentData(ByVal cWorkSheet As Worksheet)
        ' Scans rows 0-40 and columns 0-20 (A1:U41) of the seed sheet. Cells starting with "$" are
        ' replaced through GetDocumentProperty. An exception stops the scan silently and leaves
        ' the remaining cells as they were.
        Try

            Dim iRow As Integer
            Dim iCol As Integer
            For iRow = 0 To 40
                For iCol = 0 To 20
                    ' Empty cells hold Nothing and are skipped before ToString is called.
                    If Not (cWorkSheet.Rows(iRow).Cells(iCol).Value Is Nothing) Then
                        If cWorkSheet.Rows(iRow).Cells(iCol).Value.ToString.StartsWith("$") Then
                            ' The whole cell text is the lookup key, matched exactly and
                            ' case-sensitively. "$Title" gets the title, while "$title" or
                            ' "$Title:" becomes an empty string.
                            cWorkSheet.Rows(iRow).Cells(iCol).Value = GetDocumentProperty(cWorkSheet.Rows(iRow).Cells(iCol).Value.ToString)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' cerca le cordinate della cella dove iniziare ad inserire i dati
    ''' </summary>
    ''' <param name="cWorkSheet"></param>
    ''' <param name="iStartCol"></param>
    ''' <param name="iStartRow"></param>
    ''' <remarks></remarks>
    Private Sub GetEXCELStartCell(ByVal cWorkSheet As Worksheet, ByRef iStartCol As Integer, ByRef iStartRow As Integer)
        ' Searches row by row, so the first marker met wins, checking rows before columns. The
        ' match is case-insensitive on the whole cell text; for example, "StartBOM" in C8 gives
        ' row 7 and column 2. When no marker is found, the ByRef arguments keep the values passed
        ' in.
        Try

            Dim iRow As Integer
            Dim iCol As Integer
            For iRow = 0 To 40
                For iCol = 0 To 20
                    If Not (cWorkSheet.Rows(iRow).Cells(iCol).Value Is Nothing) Then
                        If cWorkSheet.Rows(iRow).Cells(iCol).Value.ToString.ToLower = "startbom" Then
                            iStartRow = iRow : iStartCol = iCol
                            Exit Sub
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the title row at iRow. Because iRow is ByRef and incremented at the end, data rows
    ''' start directly below the titles.
    ''' </summary>
    Private Sub SetExcelTitles(ByVal cWorkSheet As Worksheet, ByVal iStartCol As Integer, ByRef iRow As Integer)

        Dim cWorkBook As Workbook = cWorkSheet.Workbook
        ' Font heights are in twentieths of a point, so adding 20 makes the titles one point
        ' larger. For example, a normal height of 220 (11 pt) becomes 240 (12 pt).
        Dim iNormal As Integer = cWorkBook.Styles.NormalStyle.StyleFormat.Font.Height
        ' The whole row is made bold and taller, and each title cell is made bold again below.
        cWorkSheet.Rows(iRow).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).CellFormat.Font.Height = iNormal + 20

        ' Titles come from resources and are placed through the same offsets as the data rows, so
        ' changing an offset moves its title and its values together.
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Cnt).Value = My.Resources.SN_TITLE_CNT
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = My.Resources.SN_TITLE_TYPE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = My.Resources.SN_TITLE_QTY

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = My.Resources.SN_TITLE_CODE
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = My.Resources.SN_TITLE_DESCR
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = My.Resources.SN_TITLE_MATERIAL

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).Value = My.Resources.SN_TITLE_L
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).Value = My.Resources.SN_TITLE_H
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).Value = My.Resources.SN_TITLE_S
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).Value = My.Resources.SN_TITLE_VENA

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).Value = My.Resources.SN_TITLE_LL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).Value = My.Resources.SN_TITLE_HL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).Value = My.Resources.SN_TITLE_TOLLL
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).Value = My.Resources.SN_TITLE_TOLLH

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).Value = My.Resources.SN_TITLE_CABNAME

        ' The counter title is the only title cell not given its own bold format. It relies on the
        ' row format set above.
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

        iRow += 1

    End Sub


    ''' <summary>
    ''' Writes one bold header row for an assembly, with its GARDENIA_CAB_ID code. Single-panel
    ''' assemblies and non-assembly elements write nothing, and top assemblies are labelled with
    ''' SN_EXCEL_TOP.
    ''' </summary>
    Private Sub SetEXCELCabinetData(ByVal cWorkSheet As Worksheet, ByVal cCabNode As UltraTreeNode, ByVal iStartCol As Integer, ByRef iRow As Integer)
        ' Any exception is swallowed. iRow advances only after all of the row's cells are written.
        Try
            Dim objCabinet As Object = cCabNode.DataKey
            ' Assemblies for which Utils.IsSinglePanelAssembly returns True write nothing, and the
            ' remaining checks are skipped.
            If Not Utils.IsSinglePanelAssembly(objCabinet.instanceshape) Then

                Dim strDescr As String = My.Resources.SN_EXCEL_CABINET
                If Utils.IsTopAssembly(objCabinet.instanceshape) Then
                    strDescr = My.Resources.SN_EXCEL_TOP
                End If

                Dim cIZElement As IZElement = Utils.XFormTShapeToIZElement(objCabinet)
                ' The transformed element must be an assembly before it is cast. Any other element
                ' type writes no row.
                If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                    Dim cIZAssembly As IZAssembly = CType(cIZElement, IZAssembly)
                    ' le info specifiche dell'armadio 
                    Dim strAsmCodCliente As String = cIZAssembly.BOMPartNumber
                    Dim strAsmDescr As String = cIZAssembly.BOMDescription
                    Dim iQty As Integer = 1
                    ' The quantity is 1 unless the assembly carries a user-set BOM quantity.
                    If cIZAssembly.UseUserSetBOMQuantity Then iQty = cIZAssembly.UserSetBOMQuantity

                    'A catchare GARDENIA_CAB_ID (cod interno della cabinet)
                    Dim objZcpCabinet As IZCustomPropMgr = cIZElement.CustomPropMgr(True)
                    Dim strCabId As String = ""
                    Try
                        ' A missing property or a failed lookup leaves strCabId empty without
                        ' aborting the header row.
                        strCabId = objZcpCabinet.GetValueByName("GARDENIA_CAB_ID")
                    Catch ex As Exception
                    End Try

                    'riga Armadio
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    ' All data columns are made bold, but only type, quantity, code and
                    ' description receive values. The other columns stay empty and bold.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).CellFormat.Font.Bold = ExcelDefaultableBoolean.True
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).CellFormat.Font.Bold = ExcelDefaultableBoolean.True

                    ' The type column holds SN_EXCEL_TOP for top assemblies and SN_EXCEL_CABINET
                    ' otherwise.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strDescr
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strCabId
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = strAsmDescr

                    iRow += 1
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks the checked children of a node. Whether a child is recursed into depends on the
    ''' assembly that contains it: when objPart.parent is a drawers or doors assembly, its own child
    ''' nodes are walked with the same indent. Otherwise the child is written as a panel unless
    ''' cCabNode holds a top assembly. Unchecked children are skipped together with their whole
    ''' subtree.
    ''' </summary>
    Private Sub SetEXCELChildrenData(ByVal cWorkSheet As Worksheet, ByVal cCabNode As UltraTreeNode, ByVal iStartCol As Integer, ByRef iRow As Integer, ByVal iSpaceIndent As Integer, ByVal strSubCabinetName As String)

        For iIndex As Integer = 0 To cCabNode.Nodes.Count - 1

            Dim cDrawerNode As UltraTreeNode = cCabNode.Nodes(iIndex)

            ' The same CheckState rule as for cabinets applies, so Indeterminate children are
            ' walked too.
            If cDrawerNode.CheckedState Then

                Dim objPart As Object = cDrawerNode.DataKey
                If Not objPart Is Nothing Then

                    ' se è un cassetto/porta/ecc
                    ' verifica se lo "porta" dentro di se'
                    If Utils.IsDrawersAssembly(objPart.parent.instanceshape) Then
                        ' Recursion carries the same ByRef row, so nested panels keep filling
                        ' consecutive rows.
                        SetEXCELChildrenData(cWorkSheet, cDrawerNode, iStartCol, iRow, iSpaceIndent, "")

                    ElseIf Utils.IsDoorsAssembly(objPart.parent.instanceshape) Then
                        SetEXCELChildrenData(cWorkSheet, cDrawerNode, iStartCol, iRow, iSpaceIndent, "")

                    Else
                        Dim objCabinet As Object = cCabNode.DataKey
                        ' Panels that sit directly under a top assembly produce no rows.
                        If Utils.IsTopAssembly(objCabinet.instanceshape) Then
                            ' per il top non si stampa nulla

                        Else
                            ' esce dalla ricorsione e stampa i dati
                            SetEXCELPanelData(cWorkSheet, objPart, iStartCol, iRow, iSpaceIndent, "")

                        End If

                    End If


                End If

            End If

        Next

    End Sub


    ''' <summary>
    ''' Writes up to two rows for a shape, one for each active cover. Each row advances iRow and the
    ''' shared counter. Plain panels and generic panels have separate branches, and a curved panel
    ''' or any other shape writes nothing.
    ''' </summary>
    Private Sub SetEXCELPanelData(ByVal cWorkSheet As Worksheet, ByVal objTShape As Object, ByVal iStartCol As Integer, ByRef iRow As Integer, ByVal iSpaceIndent As Integer, ByVal strSubCabinetName As String)


        ' The plain-panel branch builds a Pannello and reads its two covers.
        If Utils.IsShapeAPanel(objTShape.instanceshape) Then
            Dim cIZElement As IZElement = Utils.XFormTShapeToIZElement(objTShape)
            Dim cIZPart As IZPart = cIZElement
            Dim iQty As Integer = 1

            'A catchare GARDENIA_IDCODE (cod interno del coilmat)
            Dim objZcp As IZCustomPropMgr = cIZElement.CustomPropMgr(True)
            Dim strIDCode As String = ""
            Try
                strIDCode = objZcp.GetValueByName("GARDENIA_IDCODE")
            Catch ex As Exception
            End Try


            Dim strCabinetName As String = ""
            ' The cabinet name comes from the nearest ancestor accepted by
            ' Utils.IsMainAssemblyCabinet. It stays empty when GetCabinetTShape returns Nothing.
            Dim pCabTshape As Object = GetCabinetTShape(objTShape)
            If Not pCabTshape Is Nothing Then strCabinetName = pCabTshape.instanceShape.name

            Try
                ' The quantity is 1 unless the part has a user-set BOM quantity. The same quantity
                ' is written on both cover rows.
                If cIZPart.UseUserSetBOMQuantity Then iQty = cIZPart.UserSetBOMQuantity


                'creiamo il pannello
                Dim cPannello As New GARDENIAPannello.Pannello(cIZElement, objTShape.instanceshape)

                ' The flag from GetCoverBordersForBOM decides whether the suppressed state is set
                ' on and then off after the covers are read. If the call raises, the flag stays
                ' False.
                Dim bSuppressState As Boolean = False
                Try
                    bSuppressState = cPannello.GetCoverBordersForBOM
                Catch ex As Exception

                End Try

                ' Borders are visited only when BordersCount is positive, and only valid, active
                ' ones are measured, by BorderID 1 to 4. The loop ends at Length - 2, so the last
                ' array entry is not visited. An exception here skips the remaining borders
                ' without stopping the cover rows.
                Try
                    'Catch delle lunghezze dei vari bordi
                    If cPannello.BordersCount > 0 Then
                        For iCountBord As Integer = 0 To cPannello.Borders.Length - 2
                            Dim cBorder As GARDENIAPannello.Border = cPannello.Borders(iCountBord)
                            If cBorder.AreSettingsValid And cBorder.IsActive Then
                                ''Catch delle versioni montate per poi mettere i dati sulle misure
                                Select Case cBorder.BorderID
                                    Case 1
                                        Dim LSX As Double
                                        Dim LSXS As Double
                                        cBorder.getMisuraSezionataOfBorder(LSX, LSXS)

                                    Case 2
                                        Dim LDX As Double
                                        Dim LDXS As Double
                                        cBorder.getMisuraSezionataOfBorder(LDX, LDXS)

                                    Case 3
                                        Dim LINF As Double
                                        Dim LINFS As Double
                                        cBorder.getMisuraSezionataOfBorder(LINF, LINFS)

                                    Case 4
                                        Dim RTSUP As Double
                                        Dim RTSUPS As Double
                                        cBorder.getMisuraSezionataOfBorder(RTSUP, RTSUPS)

                                End Select
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try


                'Catch delle misure aggiornate per poi mettere i dati su tbl

                Dim cCover1 As Cover = cPannello.Cover(0)    'Cover Front/Sup
                ' getMisuraSezionataOfCover fills three ByRef values. The first goes to the HL
                ' column, the second to the LL column and the third, unrounded, to the S1 column.
                Dim strTypeCV1 As String = cCover1.MaterialType
                Dim strMatCV1 As String = cCover1.Materiale
                Dim dbpriceCV1 As Double = cCover1.UnitPrice

                Dim l1sezCV1 As Double
                Dim HSuppCov1 As Double
                Dim SSuppSupf1 As Double
                cCover1.getMisuraSezionataOfCover(l1sezCV1, HSuppCov1, SSuppSupf1)

                Dim cCover2 As Cover = cPannello.Cover(1)    'Cover Post/Inf
                Dim strTypeCV2 As String = cCover1.MaterialType
                Dim strMatCV2 As String = cCover2.Materiale
                Dim dbpriceCV2 As Double = cCover2.UnitPrice
                Dim l2sezCV2 As Double
                Dim HSuppCov2 As Double
                Dim SSuppSupf2 As Double
                cCover2.getMisuraSezionataOfCover(l2sezCV2, HSuppCov2, SSuppSupf2)

                ' Runs only when the flag above is True. It sets the features' suppressed state to
                ' True and then back to False, after both covers have been read.
                If bSuppressState Then
                    cPannello.SetFeaturesSuppressedState(True)
                    cPannello.SetFeaturesSuppressedState(False)
                End If

                'Formattazione sottoarmadio
                Dim strSpace As String = ""
                ' Prefixes the type label with iSpaceIndent spaces. A sub-cabinet name is wrapped
                ' in angle brackets, so "A" becomes "<A>" before the cover label; the calls shown
                ' pass 0 and an empty name.
                If iSpaceIndent > 0 Then strSpace = Space(iSpaceIndent)
                If strSubCabinetName <> "" Then strSubCabinetName = "<" + strSubCabinetName + ">"

                'Write End


                'riga pannello / fronte

                If cCover1.IsActive() Then
                    ' The front or top cover row comes first and takes the current counter value.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Cnt).Value = m_iCounter

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpace + strSubCabinetName + My.Resources.SN_COVER
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strIDCode
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = cIZPart.BOMDescription
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = strMatCV1

                    ' L1 and H1 hold the panel's overall size rounded to two decimals, and both
                    ' cover rows carry the same values.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).Value = Math.Round(cPannello.L, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).Value = Math.Round(cPannello.H, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).Value = SSuppSupf1
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).Value = cCover1.GrainDirection

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).Value = Math.Round(HSuppCov1, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).Value = Math.Round(l1sezCV1, 2)

                    ' A comma is swapped for a dot before Val parses the text, so "1,5" gives 1.5.
                    ' Val stops at the first non-numeric character, so "2mm" gives 2, and an empty
                    ' text gives 0.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).Value = Val(cCover1.OverdimValueH.Replace(",", "."))
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).Value = Val(cCover1.OverdimValueL.Replace(",", "."))

                    'Write End

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).Value = strCabinetName

                    ' The counter and row advance only when this cover is active, so an inactive
                    ' front cover does not leave a gap.
                    m_iCounter += 1
                    iRow += 1
                End If


                ' When the first cover is inactive, the second cover takes its row and its counter
                ' value.
                If cCover2.IsActive() Then
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Cnt).Value = m_iCounter

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpace + strSubCabinetName + My.Resources.SN_COVER
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strIDCode
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = cIZPart.BOMDescription
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = strMatCV2

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).Value = Math.Round(cPannello.L, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).Value = Math.Round(cPannello.H, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).Value = SSuppSupf2
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).Value = cCover2.GrainDirection
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).Value = Math.Round(HSuppCov2, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).Value = Math.Round(l2sezCV2, 2)

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).Value = Val(cCover2.OverdimValueH.Replace(",", "."))
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).Value = Val(cCover2.OverdimValueL.Replace(",", "."))

                    'Write End

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).Value = strCabinetName

                    m_iCounter += 1
                    iRow += 1
                End If

            Catch ex As Exception

            End Try

        ElseIf Utils.IsShapeAGenericPanel(objTShape.instanceshape) Then

            ' The generic-panel branch mirrors the plain-panel branch, but it builds a Generic
            ' object and calls GetCoverBordersInfo before reading its covers.
            Dim cIZElement As IZElement = Utils.XFormTShapeToIZElement(objTShape)
            Dim cIZPart As IZPart = cIZElement
            Dim iQty As Integer = 1
            Dim strPartNumber As String = ""
            Dim strCabinetName As String = ""

            Dim pCabTshape As Object = GetCabinetTShape(objTShape)
            If Not pCabTshape Is Nothing Then strCabinetName = pCabTshape.instanceShape.name

            'A catchare GARDENIA_IDCODE (cod interno della parte)
            Dim objZcp As IZCustomPropMgr = cIZElement.CustomPropMgr(True)
            ' A failed lookup leaves strPartNumber empty, and the code column is written empty.
            Try
                strPartNumber = objZcp.GetValueByName("GARDENIA_IDCODE")
            Catch ex As Exception
            End Try

            Try
                If cIZPart.UseUserSetBOMQuantity Then iQty = cIZPart.UserSetBOMQuantity

                'creiamo il pannello
                Dim objGenericP As New GARDENIAPannello.Generic(cIZElement, objTShape.instanceshape)
                objGenericP.GetCoverBordersInfo()

                ' prezzo del materiale dalla lista, altrimenti quello del pannello
                Dim dbPrice As Double = Val(GetMaterialPriceFromExcel(objGenericP.MaterialType))
                If dbPrice = 0.0 Then dbPrice = objGenericP.UnitPrice

                'Catch delle versioni suppresse e montate per poi mettere i dati su tbl

                'Catch delle lunghezze dei vari bordi
                Try
                    If objGenericP.BordersCount > 0 Then
                        ' Same border read as the plain-panel branch, with the same Length - 2
                        ' bound and the same silent stop on an exception.
                        For iCountBord As Integer = 0 To objGenericP.Borders.Length - 2
                            Dim cBorder As GARDENIAPannello.Border = objGenericP.Borders(iCountBord)
                            If cBorder.AreSettingsValid And cBorder.IsActive Then
                                ''Catch delle versioni montate per poi mettere i dati sulle misure
                                Select Case cBorder.BorderID
                                    Case 1
                                        Dim LSX As Double
                                        Dim LSXS As Double
                                        cBorder.getMisuraSezionataOfBorder(LSX, LSXS)

                                    Case 2
                                        Dim LDX As Double
                                        Dim LDXS As Double
                                        cBorder.getMisuraSezionataOfBorder(LDX, LDXS)

                                    Case 3
                                        Dim LINF As Double
                                        Dim LINFS As Double
                                        cBorder.getMisuraSezionataOfBorder(LINF, LINFS)

                                    Case 4
                                        Dim RTSUP As Double
                                        Dim RTSUPS As Double
                                        cBorder.getMisuraSezionataOfBorder(RTSUP, RTSUPS)

                                End Select
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try


                ' Cover measures are read the same way as for plain panels. The first value goes
                ' to HL, the second to LL and the third to S1.
                Dim cCover1 As Cover = objGenericP.Cover(0)    'Cover Front/Sup
                Dim strTypeCV1 As String = cCover1.MaterialType
                Dim strMatCV1 As String = cCover1.Materiale
                Dim dbpriceCV1 As Double = cCover1.UnitPrice

                Dim l1sezCV1 As Double
                Dim HSuppCov1 As Double
                Dim SSuppSupf1 As Double
                cCover1.getMisuraSezionataOfCover(l1sezCV1, HSuppCov1, SSuppSupf1)

                Dim cCover2 As Cover = objGenericP.Cover(1)    'Cover Post/Inf
                Dim strTypeCV2 As String = cCover1.MaterialType
                Dim strMatCV2 As String = cCover2.Materiale
                Dim dbpriceCV2 As Double = cCover2.UnitPrice
                Dim l2sezCV2 As Double
                Dim HSuppCov2 As Double
                Dim SSuppSupf2 As Double
                cCover2.getMisuraSezionataOfCover(l2sezCV2, HSuppCov2, SSuppSupf2)

                'Write End


                'Formattazione sottoarmadio
                Dim strSpace As String = ""
                ' Only the second cover's label uses strSubCabinetName here. The first row's label
                ' is just the indent plus SN_EXCEL_PANEL.
                If iSpaceIndent > 0 Then strSpace = Space(iSpaceIndent)

                'riga pannellocurvo / fronte

                If cCover1.IsActive() Then
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Cnt).Value = m_iCounter

                    ' The first row labels the shape as a panel. Its material column shows the
                    ' Generic object's MaterialType, not the cover's Materiale.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpace + My.Resources.SN_EXCEL_PANEL
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strPartNumber 'Min
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = cIZPart.BOMDescription
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = objGenericP.MaterialType   'MinMat

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).Value = Math.Round(objGenericP.L, 2) 'LL
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).Value = Math.Round(objGenericP.H, 2) 'HH
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).Value = SSuppSupf1                       'MS1
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).Value = cCover1.GrainDirection         'MVP1

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).Value = Math.Round(HSuppCov1, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).Value = Math.Round(l1sezCV1, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).Value = Val(cCover1.OverdimValueH.Replace(",", "."))
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).Value = Val(cCover1.OverdimValueL.Replace(",", "."))

                    'Write End

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).Value = strCabinetName

                    m_iCounter += 1
                    iRow += 1
                End If

                '--------------------------------------
                'riga pannellocurvo / retro
                If cCover2.IsActive() Then
                    ' The second row uses the cover label and the second cover's Materiale, so the
                    ' two rows of one generic panel can differ in type and material text.
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Cnt).Value = m_iCounter

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Type).Value = strSpace + strSubCabinetName + My.Resources.SN_COVER
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Qty).Value = iQty

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Code).Value = strPartNumber 'Min
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Descr).Value = cIZPart.BOMDescription
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Material).Value = strMatCV2   'MinMat

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_L1).Value = Math.Round(objGenericP.L, 2) 'LL
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_H1).Value = Math.Round(objGenericP.H, 2) 'HH
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_S1).Value = SSuppSupf2                   'MS1
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_Vena).Value = cCover2.GrainDirection         'MVP1
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_LL).Value = Math.Round(HSuppCov2, 2)
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_HL).Value = Math.Round(l2sezCV2, 2)

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollH).Value = Val(cCover2.OverdimValueH.Replace(",", "."))
                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_TollL).Value = Val(cCover2.OverdimValueL.Replace(",", "."))

                    'Write End

                    cWorkSheet.Rows(iRow).Cells(iStartCol + m_iCol_CabName).Value = strCabinetName

                    m_iCounter += 1
                    iRow += 1
                End If


            Catch ex As Exception

            End Try

        ElseIf Utils.IsShapeACurvedPanel(objTShape.instanceshape) Then

        End If

    End Sub


    ''' <summary>
    ''' Returns the path the user confirmed, or an empty string on cancel. The suggested full path
    ''' presets the file name, and its folder becomes the initial directory.
    ''' </summary>
    Private Function SelectFileExcelToSave(ByVal strSuggestedFile As String) As String
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.FileName = strSuggestedFile

        ' The caller appends "_Covers.xlsx", so the suggestion it passes is not empty and the
        ' first branch applies. RestoreDirectory is left False there.
        If strSuggestedFile <> "" Then
            saveFileDialog.RestoreDirectory = False
            saveFileDialog.InitialDirectory = Path.GetDirectoryName(strSuggestedFile)
        Else
            saveFileDialog.RestoreDirectory = True
        End If

        saveFileDialog.Title = "Jalsario Covers BOM - Select XLS file to save"
        ' The first filter entry shows all three extensions together. The extension the user ends
        ' with can later be overridden by the seed workbook's format.
        saveFileDialog.Filter = "All Excel Files (*.xlsx; *.xls; *.xlsm)|*.xlsx;*.xls;*.xlsm|Excel 2007-2010 Files(*.xlsx)|*.xlsx|Excel 97-2003 Files(*.xls)|*.xls|Excel Macro Files(*.xlsm)|*.xlsm"

        If saveFileDialog.ShowDialog() = DialogResult.OK Then
            Return saveFileDialog.FileName
        End If

        Return ""
    End Function

    ''' <summary>
    ''' cerca di modificare (se trovati) tutti i caratteri non validi nel nome di default del file di output
    ''' </summary>
    ''' <param name="strName"></param>
    Private Function VerifyFileName(ByVal strName As String) As String
        ' Replaces every character that Path.GetInvalidFileNameChars reports. For example,
        ' "A/B?_Covers.xlsx" becomes "A_B__Covers.xlsx".
        Dim strResult As String = strName
        Dim arrInvalidChars As Char() = System.IO.Path.GetInvalidFileNameChars()
        For Each c As Char In arrInvalidChars
            strResult = strResult.Replace(CStr(c), "_")
        Next
        Return strResult
    End Function

    ''' <summary>
    ''' Reloads the price list for each export from the panel folder. It leaves the field Nothing
    ''' when the folder is empty, the file is absent or the load fails.
    ''' </summary>
    Private Sub SetExcelWSheetPrices()

        ' Clearing the field first keeps a sheet from an earlier export from being used when this
        ' load fails.
        m_cWorkSheetMaterialPrices = Nothing

        ' deve avere l'accesso ad un file commerciale aggiornato con al momento i costi e i codici 
        Dim strFolder As String = Utils.GetPanelFolder
        If strFolder <> "" Then

            ' The separator is added only when missing, so folders given with or without a
            ' trailing backslash give the same path.
            If Not strFolder.EndsWith("\") Then strFolder += "\"

            If File.Exists(strFolder + "MaterialCList.xlsx") Then
                ' path al file con la lista materiali
                Dim cWorkBook As Workbook = Nothing
                Try
                    ' FileShare.ReadWrite lets the file be read even while another process holds
                    ' it open for writing.
                    Using fs As New FileStream(strFolder + "MaterialCList.xlsx", FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        cWorkBook = Workbook.Load(fs)
                    End Using
                Catch ex As Exception

                End Try

                ' Only the first worksheet of the price workbook is searched.
                If Not cWorkBook Is Nothing Then m_cWorkSheetMaterialPrices = cWorkBook.Worksheets(0)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks for strMaterialType in column A, starting at row index 1 so the first row is skipped.
    ''' The comparison trims and ignores case. On a match it returns column B's text with commas
    ''' turned into dots. For example, "Oak" next to "12,50" returns "12.50". It returns an empty
    ''' string when there is no sheet, no match or any exception.
    ''' </summary>
    Private Function GetMaterialPriceFromExcel(ByVal strMaterialType As String) As String
        Dim strResult As String = ""
        Dim strRet As String = ""

        If Not m_cWorkSheetMaterialPrices Is Nothing Then
            Try

                Dim iCount As Integer = 0
                Dim iRow As Integer = 1

                Dim strType As String = ""

                Dim iCol As Object = 0

                strType = ""

                ' The loop ends on a match or after 100 consecutive empty cells in column A.
                Do
                    Dim objCell As Object = m_cWorkSheetMaterialPrices.Rows(iRow).Cells(iCol).Value

                    If Not objCell Is Nothing Then

                        ' A non-empty cell resets the empty-cell count, so gaps shorter than 100
                        ' rows are crossed and the search goes on.
                        iCount = 0

                        Dim strMaterialParamType As String = objCell.ToString
                        If strMaterialParamType.Trim.ToUpper = strMaterialType.Trim.ToUpper Then

                            ' An empty price cell makes ToString raise. The catch then leaves the
                            ' result empty, and the generic branch falls back to the panel's
                            ' UnitPrice.
                            Dim objCellPrice As Object = m_cWorkSheetMaterialPrices.Rows(iRow).Cells(iCol + 1).Value
                            strRet = objCellPrice.ToString.Replace(",", ".")

                            strResult = strRet
                            Exit Do
                        End If

                    Else
                        iCount += 1

                    End If

                    iRow += 1

                Loop While iCount < 100

            Catch ex As Exception
            End Try
        End If

        Return strResult
    End Function


    ''' <summary>
    ''' restituisce La Property
    ''' </summary>
    ''' <param name="strProperty"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDocumentProperty(ByVal strProperty As String) As String
        ' Maps each known "$" token to a custom document property of the active document, whose
        ' name is the token text with a fixed prefix instead of "$". Matching is exact and
        ' case-sensitive, and unknown tokens return an empty string.
        Dim cDoc As IZDoc = m_cIZBaseApp.ActiveDoc
        Dim objZcp As IZCustomDocPropertiesMgr = cDoc.CustomDocPropertiesMgr

        Dim strVal As String = ""

        Select Case strProperty
            Case "$Title"
                strVal = objZcp("GARDENIATitle")
            Case "$Project"
                strVal = objZcp("GARDENIAProject")
            Case "$Revision"
                strVal = objZcp("GARDENIARevision")
            Case "$Version"
                strVal = objZcp("GARDENIAVersion")
            Case "$Author"
                strVal = objZcp("GARDENIAAuthor")
            Case "$State"
                strVal = objZcp("GARDENIAState")
            Case "$Date"
                strVal = objZcp("GARDENIADate")
            Case "$Description"
                strVal = objZcp("GARDENIADescription")
            Case "$CodeProduction"
                strVal = objZcp("GARDENIACodeProduction")
            Case "$CodeClient"
                strVal = objZcp("GARDENIACodeClient")
            Case "$Client"
                strVal = objZcp("GARDENIAClient")

        End Select

        ' The returned text replaces the placeholder cell in FillDocumentData, so an unknown token
        ' clears that cell.
        Return strVal
    End Function

    ''' <summary>
    ''' Walks up from the shape's parent until Utils.IsMainAssemblyCabinet accepts an ancestor, and
    ''' returns that ancestor. The shape itself is never tested. Any exception during the walk
    ''' returns Nothing, and callers then write an empty cabinet name.
    ''' </summary>
    Private Function GetCabinetTShape(ByVal objTShape As Object) As Object
        Dim pCabTshape As Object = Nothing

        Try
            Dim par As Object = objTShape.parent
            Try
                ' The loop has no depth limit of its own. It ends only on a match or when an
                ' exception is raised while reading a parent.
                While Not Utils.IsMainAssemblyCabinet(par.instanceshape)
                    par = par.parent
                End While

                pCabTshape = par

            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Return pCabTshape
    End Function


End Class
