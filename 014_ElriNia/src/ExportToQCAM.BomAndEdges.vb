' Writes an element's BOM and document information into the export stream as pipe-separated
' key|value lines grouped under bracketed section headers, and provides the edge helpers used when
' exporting profiles. ExportBOMInfoData reads the element's cabinet assembly, the element's own
' BOM data, its custom properties and the active document's custom properties, and writes them in
' a fixed order. getEdgePoint turns an edge ID of the shared body m_cIZBody into a point scaled by
' 1000, optionally offset along the edge. GetMaxPointDist uses it with the shared transform
' m_cMtrx and origin m_cOriginPt to find the longest edge. ExportInnerFaceEdges writes per-profile
' headers before passing each edge list to ExportFaceEdges.
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Math
Imports GARDENIADrill
Imports interop.ValvaVik
Imports interop.CxTskApiIcEnt
Imports interop.CxDataApiIcEnt
Imports interop.CxAutApiIcEnt
Imports ICAOCommon
Imports CxForm

Partial Public Class ExportToQCAM

#Region "DATI DA EREDITARE"



#End Region

#Region "INFORMAZIONI BOM e SUL DOCUMENTO ASSEMBLAGGIO"

    ' *******************************************************************************************
    ' FUNCTION: ExportBOMInfoData
    ' *******************************************************************************************
    ' EXPORT BOM INFO
    ' *******************************************************************************************
    Private Function ExportBOMInfoData(ByVal cIZElement As IZElement, ByVal cStreamWriter As System.IO.StreamWriter) As Boolean

        'PARTE INFO SE PRESENTE
        Dim objAssemblage As IZAssembly
        Dim cIZPart As IZPart
        Dim strBomPartNameAss As String = ""
        Dim strDescriptionAss As String = ""
        Dim iColRip As Integer = GetMultiplierValue(cIZElement)

        ' Any exception that reaches the outer Catch is swallowed, so the function falls through
        ' and returns the Boolean default False. Sections already written stay in the stream.
        Try

            ' The assembly lookup has its own guard. If the element cannot be mapped to a cabinet
            ' assembly, both assembly fields stay empty, but the [DATIASSEMBLAGGIO] section is
            ' still written.
            Try
                ' The element is converted to a shape and back, so the cabinet assembly can be
                ' found from the shape and then read through the IZAssembly interface.
                Dim objTShape As Object = Utils.XformIZElementToTShape(m_objICPage, cIZElement)
                Dim cCabinetAssembly As Object = Utils.GetCabinetAssembly(objTShape)
                Dim assElement As IZElement

                assElement = Utils.XFormTShapeToIZElement(cCabinetAssembly)
                objAssemblage = assElement
                strBomPartNameAss = objAssemblage.BOMPartNumber
                strDescriptionAss = objAssemblage.BOMDescription

            Catch ex As Exception

            End Try

            cStreamWriter.WriteLine()
            cStreamWriter.WriteLine("[DATIASSEMBLAGGIO]")
            cStreamWriter.WriteLine("ParteNumero|" & strBomPartNameAss)
            cStreamWriter.WriteLine("Descrizione|" & strDescriptionAss)
            cStreamWriter.WriteLine("PathImmagine|" & m_strAssImageFile)

            Dim strBomPartName As String = ""
            Dim strDescription As String = ""

            ' The assignment needs the element to support IZPart. If it does not, the exception
            ' ends the export here with False, after the assembly section has already been
            ' written.
            cIZPart = cIZElement
            strBomPartName = cIZPart.BOMPartNumber
            strDescription = cIZPart.BOMDescription

            cStreamWriter.WriteLine()
            cStreamWriter.WriteLine("[DATIGENERALI]")
            cStreamWriter.WriteLine("ParteNumero|" & strBomPartName)
            cStreamWriter.WriteLine("Descrizione|" & strDescription)

            'DATI POSTI PWL
            Dim cCustMgr As IZCustomPropMgr
            Dim i As Integer
            Dim strCustName As String = ""
            Dim objPropValue As Object = Nothing

            cCustMgr = cIZElement.CustomPropMgr(True)

            Dim strGARDENIA_ID As String = ""
            Dim strGARDENIA_IDCODE As String = ""
            ' Counts the custom properties that are neither GARDENIA_ID nor GARDENIA_IDCODE, which
            ' are the entries later listed under [DATIAGGIUNTIVI].
            Dim iCustCont As Integer = 0

            ' READ THE ELEMENT IDENTIFIERS FROM THE CUSTOM PROPERTIES
            Try
                With cCustMgr
                    For i = 0 To .Count - 1
                        ' Cleared so that each pass starts without the previous entry's name and
                        ' value.
                        strCustName = ""
                        objPropValue = Nothing
                        .GetAt(i, strCustName, objPropValue)
                        ' In a single-line If, the colon-joined decrement is also conditional, so
                        ' a matching name cancels the increment below. With properties A,
                        ' GARDENIA_ID, B the count ends at 2. If the loop throws partway, the
                        ' count and the IDs hold only what was read before the failure.
                        If strCustName = "GARDENIA_ID" Then strGARDENIA_ID = objPropValue : iCustCont -= 1
                        If strCustName = "GARDENIA_IDCODE" Then strGARDENIA_IDCODE = objPropValue : iCustCont -= 1
                        iCustCont += 1
                    Next
                End With
            Catch ex As Exception

            End Try

            ' When no IDCODE property exists, GARDENIA_IDCODE repeats GARDENIA_ID so the line is
            ' never left blank while an ID is present.
            If strGARDENIA_IDCODE = "" Then
                strGARDENIA_IDCODE = strGARDENIA_ID
            End If

            cStreamWriter.WriteLine("GARDENIA_ID|" & strGARDENIA_ID)
            cStreamWriter.WriteLine("GARDENIA_IDCODE|" & strGARDENIA_IDCODE)
            cStreamWriter.WriteLine("Num_RIP|" & iColRip)

            Dim strGARDENIATitle As String = ""
            Dim strGARDENIADate As String = ""
            Dim strGARDENIAProject As String = ""
            Dim strGARDENIARevision As String = ""
            Dim strGARDENIAVersion As String = ""
            Dim strGARDENIAAuthor As String = ""
            Dim strGARDENIAState As String = ""
            Dim strGARDENIADescription As String = ""
            Dim strGARDENIACodeProduction As String = ""
            Dim strGARDENIACodeClient As String = ""
            Dim strGARDENIAClient As String = ""

            Dim cDoc As IZDoc
            Dim zCustProp As IZCustomDocPropertiesMgr
            Dim iCount As Integer
            Dim iIndex As Integer
            Dim strCustDocName As String

            Try
                ' If any step of this lookup fails, every document field not yet read stays empty
                ' and the lines below are still written.
                cDoc = m_cIZBaseApp.ActiveDoc
                zCustProp = cDoc.CustomDocPropertiesMgr

                iCount = zCustProp.PropertyCount
                ' Indexes run from 1 to PropertyCount here, unlike the 0-based element properties
                ' above. Each recognised name is read back by that name, and other names are
                ' ignored.
                For iIndex = 1 To iCount
                    strCustDocName = zCustProp.GetPropertyNameAtIndex(iIndex)
                    Select Case strCustDocName
                        Case "GARDENIATitle"
                            strGARDENIATitle = zCustProp.Item("GARDENIATitle")
                        Case "GARDENIAProject"
                            strGARDENIAProject = zCustProp.Item("GARDENIAProject")
                        Case "GARDENIARevision"
                            strGARDENIARevision = zCustProp.Item("GARDENIARevision")
                        Case "GARDENIAVersion"
                            strGARDENIAVersion = zCustProp.Item("GARDENIAVersion")
                        Case "GARDENIAAuthor"
                            strGARDENIAAuthor = zCustProp.Item("GARDENIAAuthor")
                        Case "GARDENIAState"
                            strGARDENIAState = zCustProp.Item("GARDENIAState")
                        Case "GARDENIADescription"
                            strGARDENIADescription = zCustProp.Item("GARDENIADescription")
                        Case "GARDENIADate"
                            strGARDENIADate = zCustProp.Item("GARDENIADate")
                        Case "GARDENIACodeProduction"
                            strGARDENIACodeProduction = zCustProp.Item("GARDENIACodeProduction")
                        Case "GARDENIACodeClient"
                            strGARDENIACodeClient = zCustProp.Item("GARDENIACodeClient")
                        Case "GARDENIAClient"
                            strGARDENIAClient = zCustProp.Item("GARDENIAClient")
                    End Select
                Next iIndex
            Catch ex As Exception

            End Try

            ' The lines are written in this fixed order whatever order the properties were found
            ' in, with an empty value when a property is absent.
            cStreamWriter.WriteLine("Title|" & strGARDENIATitle)
            cStreamWriter.WriteLine("Project|" & strGARDENIAProject)
            cStreamWriter.WriteLine("Revision|" & strGARDENIARevision)
            cStreamWriter.WriteLine("Version|" & strGARDENIAVersion)
            cStreamWriter.WriteLine("Author|" & strGARDENIAAuthor)
            cStreamWriter.WriteLine("State|" & strGARDENIAState)
            ' CR-LF pairs in the description become spaces, so the value stays on its single
            ' key|value line.
            cStreamWriter.WriteLine("Description|" & strGARDENIADescription.Replace(vbCrLf, " "))
            cStreamWriter.WriteLine("Date|" & strGARDENIADate)
            cStreamWriter.WriteLine("CodeProduction|" & strGARDENIACodeProduction)
            cStreamWriter.WriteLine("CodeClient|" & strGARDENIACodeClient)
            cStreamWriter.WriteLine("Client|" & strGARDENIAClient)

            cStreamWriter.WriteLine()
            cStreamWriter.WriteLine("[DATIAGGIUNTIVI]")
            ' This matches the number of Custom lines written below, provided both passes read the
            ' same property list.
            cStreamWriter.WriteLine("NElementi|" & iCustCont)

            ' This second pass runs outside the inner guard, so a failing GetAt here ends the
            ' export with False, with NElementi already written.
            For i = 0 To cCustMgr.Count - 1
                cCustMgr.GetAt(i, strCustName, objPropValue)
                If strCustName <> "GARDENIA_ID" And strCustName <> "GARDENIA_IDCODE" Then
                    ' The suffix is the raw property index, so numbering can skip values. If
                    ' GARDENIA_ID sits at index 1, the lines are Custom0, Custom2 and so on.
                    cStreamWriter.WriteLine("Custom" & i & "|" & strCustName & "|" & objPropValue)
                End If
            Next

            cStreamWriter.WriteLine()
            ' Only reaching this line yields True.
            Return True

        Catch ex As Exception

        End Try

    End Function


#End Region

#Region "METODI PER ESPORTARE I DATI DEI FORI COIN NEI PROFILI"

    ' *******************************************************************************************
    ' FUNCTION: GetMaxPointDist
    ' *******************************************************************************************
    ' RETURNS IN cStart AND cEnd THE END POINTS, RELATIVE TO THE ORIGIN,
    ' OF THE LONGEST EDGE AMONG THE ONES IN INPUT
    ' *******************************************************************************************
    Private Function GetMaxPointDist(ByVal oEdgesID As Object, _
                                    ByRef cStart As ICVector4d, ByRef cEnd As ICVector4d) As Boolean

        Dim cStartPoint As New ICVector4d
        Dim cEndPoint As New ICVector4d
        Dim cVStart As ICVector4d, cVEnd As ICVector4d
        Dim cEdge As IZBodyEdge
        ' The length starts at zero and the test below is a strict >. Zero-length edges never win,
        ' and among edges of equal length the first is kept. If no edge wins, cStart and cEnd are
        ' left unchanged and True is still returned.
        Dim dLengthEdge As Double = 0R

        Try
            cEdge = m_cIZBody

            Dim iEdge As Integer
            Dim oEdgeID As Long

            'ELABORO TUTTI GLI SPIGOLI FORNITI E RESTITUISCO LO SPIGOLO PIU' LUNGO
            'IN TERMINI DI DISTANZA DEI PUNTI ESTREMI
            For iEdge = 0 To UBound(oEdgesID)

                ' Each entry is converted to Long. An ID of 0 counts as False and is skipped.
                oEdgeID = CLng(oEdgesID(iEdge))
                If oEdgeID Then

                    'RECUPERO I PUNTI DI INIZIO E FINE DELLO SPIGOLO
                    cVStart = getEdgePoint(oEdgeID, 0, 0)
                    ' Pairs with the call above: selector 0 reads the start point and 2 the end
                    ' point, both without an offset.
                    cVEnd = getEdgePoint(oEdgeID, 2, 0)

                    'EXPORTO LE MISURE RIFERITE ALL'ORIGINE DEI COMPONENTI NON LOCALIZZATA!!!
                    cVStart = m_cMtrx.MultiplyByVector(cVStart)
                    ' Both points are transformed by the shared matrix and then have the shared
                    ' origin subtracted, so the points handed back are relative to m_cOriginPt.
                    cVEnd = m_cMtrx.MultiplyByVector(cVEnd)
                    cVStart.SubtractVector(m_cOriginPt)
                    cVEnd.SubtractVector(m_cOriginPt)

                    Dim dEdgeLen As Double
                    dEdgeLen = Utils.GetPointDistance(cVStart.X, cVStart.Y, cVStart.Z, cVEnd.X, cVEnd.Y, cVEnd.Z)

                    'RESTITUISCO LO SPIGOLO PIU' LUNGO
                    If dEdgeLen > dLengthEdge Then

                        dLengthEdge = dEdgeLen
                        ' cStart and cEnd must be existing objects supplied by the caller, because
                        ' their positions are set rather than the references replaced.
                        cStart.SetPosition(cVStart.X, cVStart.Y, cVStart.Z)
                        cEnd.SetPosition(cVEnd.X, cVEnd.Y, cVEnd.Z)

                    End If

                End If

            Next iEdge
            Return True

        Catch ex As Exception

            ' The error is shown to the user together with the INI file being processed, and then
            ' False is returned.
            MessageBox.Show("Error " & ex.ToString & vbCrLf & vbCrLf & _
                           "In ElriNia.GetMaxPointDist" & vbCrLf & _
                           "Elaborating " & m_strExportINIFile, _
                           "Sample Works", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function

    ' *******************************************************************************************
    ' FUNCTION: ExportInnerFaceEdges
    ' *******************************************************************************************
    ' EXPORT SPIGOLI PER CURVA PASSANTE x SPIGOLI MULTIPLI => l'Array deve già essere ordinato
    ' per ottenere così un profilo aperto con punto d'inizio e fine determinati
    ' *******************************************************************************************
    Private Function ExportInnerFaceEdges(ByVal cStreamWriter As System.IO.StreamWriter, ByVal oEdgesID As Object) As Boolean

        ExportInnerFaceEdges = False

        Try
            'VERIFICO CHE IL PARAMETRO PASSATO ABBIA INFORMAZIONI
            If UBound(oEdgesID) >= 0 Then

                ' With three profiles this writes NProfili|3, then Profilo|1 to Profilo|3, each
                ' followed by its own NElementi count.
                cStreamWriter.WriteLine("NProfili|" & UBound(oEdgesID) + 1)

                For iEdgesLoop As Integer = 0 To UBound(oEdgesID)

                    Dim iEdges() As Integer
                    ' Each item must convert to an Integer array. Otherwise the exception ends the
                    ' export with False, and the lines already written stay in the stream.
                    iEdges = oEdgesID(iEdgesLoop)

                    cStreamWriter.WriteLine("Profilo|" & iEdgesLoop + 1)
                    cStreamWriter.WriteLine("NElementi|" & UBound(iEdges) + 1)

                    'ESPORTO GLI SPIGOLI DI UN PROFILO
                    ExportFaceEdges(cStreamWriter, iEdges)
                Next iEdgesLoop
            End If

        Catch ex As Exception

            ExportInnerFaceEdges = False
            Exit Function

        End Try

        ExportInnerFaceEdges = True

    End Function

    ' *******************************************************************************************
    ' FUNCTION: getEdgePoint
    ' *******************************************************************************************
    ' RESTITUISCO I PUNTI DI INIZIO MEDIO E FINE DI UNO SPIGOLO.
    ' *******************************************************************************************
    Private Function getEdgePoint(ByVal lEdgeID As Long, _
                                  ByVal iPoint As Integer, ByVal dOffset As Double) As ICVector4d

        Dim point As ZMathPoint = Nothing
        Dim vector As ZMathVector = Nothing
        Dim cV As New ICVector4d
        Dim cW As New ICVector4d

        ' Edge queries go through the shared body viewed as IZBodyEdge.
        Dim oEdge As IZBodyEdge = m_cIZBody

        'RECUPERO L'EVENTUALE OFFSET DELLO SPIGOLO DALLA FACCIA PER TUTTI I TIPI DI PROFILO
        If iPoint = 0 Then

            ' The start info fills point and vector. Coordinates are scaled by 1000, so a point at
            ' X = 0.25 becomes X = 250.
            oEdge.GetEdgeStartInfo(lEdgeID, point, vector)
            cV.SetPosition(point.X * 1000, point.Y * 1000, point.Z * 1000)
            If dOffset <> 0 Then
                cW.SetPosition(vector.X, vector.Y, vector.Z)
                ' With a non-zero offset the point moves by dOffset along the vector returned for
                ' that position. With a zero offset the scaled point is returned unchanged.
                cV.MoveAlongVector(cW, dOffset)
            End If
            Return cV

        ElseIf iPoint = 1 Then

            ' Selector 1 reads the mid point of the edge, scaled and offset the same way as the
            ' start.
            oEdge.GetEdgeMidInfo(lEdgeID, point, vector)
            cV.SetPosition(point.X * 1000, point.Y * 1000, point.Z * 1000)
            If dOffset <> 0 Then
                cW.SetPosition(vector.X, vector.Y, vector.Z)
                cV.MoveAlongVector(cW, dOffset)
            End If
            Return cV


        Else

            ' Every iPoint other than 0 and 1 lands in this end-point branch.
            oEdge.GetEdgeEndInfo(lEdgeID, point, vector)
            cV.SetPosition(point.X * 1000, point.Y * 1000, point.Z * 1000)
            If dOffset <> 0 Then
                cW.SetPosition(vector.X, vector.Y, vector.Z)
                ' At the end point the offset is negated, so the same positive dOffset moves the
                ' start and end points in opposite senses along their vectors.
                cV.MoveAlongVector(cW, -dOffset)
            End If
            Return cV
        End If


    End Function


#End Region


End Class
