' Writes panel and part descriptions into a text export as sections of pipe-separated records.
' Generic panels get a full block: panel data, two veneer records, an optional support-plane
' normal, and the active borders plus an optional reference border. Curved panels get only the
' panel data, and plain elements get only their name and bill-of-materials data. The geometry is
' mapped into the export frame through the class fields m_cMtrx and m_cOriginPt and rounded with
' m_iPrecision and m_iNormalPrecision, which these methods read but never set. GetMultiplierValue
' separately works out a quantity multiplier by walking up the assembly hierarchy.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ICAOCommon.CATMathTransformation
Imports ICAOCommon.ICApiIc
Partial Public Class ExportToQCAM

#Region "********************  GENERIC PART DATA EXPORT  *********************************"

    ''' <summary>
    ''' Output order is fixed: blank line, part name, BOM data, [DatiPannello], [Impiallacciature],
    ''' then [Bordature] only when the panel has a border array.
    ''' </summary>
    Private Sub ExportGenericPanelDataInformations(ByVal cGARDENIAPanel As GARDENIAPannello.Generic, ByVal cStreamWriter As StreamWriter)

        'Scrive il nome della parte
        cStreamWriter.WriteLine()
        ' The blank line written just before separates this part's block from the previous one,
        ' and the "#PartName :" line marks where the block starts.
        cStreamWriter.WriteLine("#PartName :" & cGARDENIAPanel.PanelIZElement.Name)

        ExportBOMInfoData(cGARDENIAPanel.PanelIZElement, cStreamWriter)

        cStreamWriter.WriteLine("[DatiPannello]")
        cStreamWriter.WriteLine("Materiale |" & cGARDENIAPanel.Materiale)
        cStreamWriter.WriteLine("Tipo Materiale |" & cGARDENIAPanel.MaterialType)
        ' ToString follows the current culture, so a comma decimal separator is turned into a dot,
        ' e.g. 12,5 becomes 12.5.
        cStreamWriter.WriteLine("Prezzo Unitario |" & cGARDENIAPanel.UnitPrice.ToString.Replace(",", "."))
        cStreamWriter.WriteLine("Direzione Vena |" & cGARDENIAPanel.GrainDirection)
        cStreamWriter.WriteLine("Scarto |" & cGARDENIAPanel.Discard.ToString.Replace(",", "."))
        cStreamWriter.WriteLine("OverDim_L |" & cGARDENIAPanel.OverdimOptionL & "|" & cGARDENIAPanel.OverdimValueL)
        cStreamWriter.WriteLine("OverDim_H |" & cGARDENIAPanel.OverdimOptionH & "|" & cGARDENIAPanel.OverdimValueH)
        cStreamWriter.WriteLine("OverDim_S |" & cGARDENIAPanel.OverdimOptionS & "|" & cGARDENIAPanel.OverdimValueS)
        Dim iUM As Integer = 0 : Dim dQuantity As Double
        ' getQuantity fills iUM and dQuantity by reference; when it returns False, the unit,
        ' quantity and total-price lines are all left out.
        If (cGARDENIAPanel.getQuantity(iUM, dQuantity)) Then
            cStreamWriter.WriteLine("Unità di Misura |" & iUM)
            cStreamWriter.WriteLine("Quantità |" & dQuantity.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Prezzo Totale |" & cGARDENIAPanel.GetTotalPrice().ToString.Replace(",", "."))
        End If
        cStreamWriter.WriteLine("[Impiallacciature]")
        Dim cTmpVect As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        ' The face normal is rotated by m_cMtrx into the export frame. Unlike the border points,
        ' it is not shifted by m_cOriginPt, because it is a direction.
        cTmpVect = cGARDENIAPanel.Cover(0).FaceNormal
        cTmpVect = m_cMtrx.MultiplyByVector(cTmpVect)
        cStreamWriter.Write("Impiallacciatura0|")
        ' Math.Abs turns VB's True value of -1 into 1, so an active flag is written as 1 and an
        ' inactive one as 0.
        cStreamWriter.Write(Math.Abs(Val(cGARDENIAPanel.Cover(0).IsActive)) & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).Materiale & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).MaterialType & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).Thickness.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).PositionNote & "|")

        ' The FormatNumber arguments give m_iNormalPrecision decimals, keep the leading zero, do
        ' not wrap negatives in parentheses and add no digit grouping. For example, -0.70710678
        ' with precision 3 becomes "-0.707".
        cStreamWriter.Write(FormatNumber(cTmpVect.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cTmpVect.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cTmpVect.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        ' Every field, including the last one, is followed by "|", and WriteLine then ends the
        ' record.
        cStreamWriter.WriteLine()


        ' Same layout as the first veneer record, but for Cover(1), so Cover must hold at least
        ' two entries.
        cTmpVect = cGARDENIAPanel.Cover(1).FaceNormal
        cTmpVect = m_cMtrx.MultiplyByVector(cTmpVect)
        cStreamWriter.Write("Impiallacciatura1|")
        cStreamWriter.Write(Math.Abs(Val(cGARDENIAPanel.Cover(1).IsActive)) & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).Materiale & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).MaterialType & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).Thickness.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).PositionNote & "|")
        cStreamWriter.Write(FormatNumber(cTmpVect.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cTmpVect.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cTmpVect.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.WriteLine()


        ' Normale piano appoggio
        If cGARDENIAPanel.RefCover > 0 Then
            cTmpVect = cGARDENIAPanel.Cover(cGARDENIAPanel.RefCover - 1).FaceNormal
            cTmpVect = m_cMtrx.MultiplyByVector(cTmpVect)
            cStreamWriter.Write("PianoAppoggio|")
            cStreamWriter.Write(FormatNumber(cTmpVect.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
            cStreamWriter.Write(FormatNumber(cTmpVect.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
            cStreamWriter.Write(FormatNumber(cTmpVect.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
        End If


        ' With no border array, the whole [Bordature] section, including the reference border, is
        ' skipped.
        If (Not (cGARDENIAPanel.Borders Is Nothing)) Then
            cStreamWriter.WriteLine()
            cStreamWriter.WriteLine("[Bordature]")

            Dim iBorders As Integer = 0

            ' The loop stops at Length - 2, so the last array element is never counted. With 5
            ' elements, only indices 0 to 3 are checked. This pass must use the same filter as the
            ' writing loop so that NElementi matches the number of Bordo lines.
            For iLoop As Integer = 0 To cGARDENIAPanel.Borders.Length - 2
                Dim cBorder As GARDENIAPannello.Border = cGARDENIAPanel.Borders(iLoop)
                If (Not (cBorder Is Nothing)) Then
                    If (cBorder.IsActive) Then	'<CHANGE>CONSIDERO SOLO QUELLI ATTIVI
                        iBorders = iBorders + 1
                    End If
                End If
            Next

            ' The count comes before the records so that a reader knows how many Bordo lines
            ' follow.
            cStreamWriter.WriteLine("NElementi|" & iBorders)

            ' These three doubles are reused as by-reference outputs for every start and end point
            ' read below.
            Dim dPtX As Double, dPtY As Double, dPtZ As Double
            Dim cStartPoint As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
            Dim cEndPoint As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
            Dim cNormal As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d

            For iLoop As Integer = 0 To cGARDENIAPanel.Borders.Length - 2
                Dim cBorder As GARDENIAPannello.Border = cGARDENIAPanel.Borders(iLoop)
                If (Not (cBorder Is Nothing)) Then
                    If (cBorder.IsActive) Then	'<CHANGE>CONSIDERO SOLO QUELLI ATTIVI
                        ' The start and end points are copied into vectors so they can go through
                        ' the same matrix as the normals.
                        cBorder.GetStartPoint(dPtX, dPtY, dPtZ)
                        cStartPoint.SetPosition(dPtX, dPtY, dPtZ)
                        cBorder.GetEndPoint(dPtX, dPtY, dPtZ)
                        cEndPoint.SetPosition(dPtX, dPtY, dPtZ)
                        ' Trasla i punti
                        cStartPoint = m_cMtrx.MultiplyByVector(cStartPoint)
                        cEndPoint = m_cMtrx.MultiplyByVector(cEndPoint)
                        ' Traslali all'origine
                        cStartPoint.SubtractVector(m_cOriginPt)
                        cEndPoint.SubtractVector(m_cOriginPt)
                        cNormal = cBorder.FaceNormal
                        cNormal = m_cMtrx.MultiplyByVector(cNormal)
                        ' The label uses the array index rather than a running count, so skipped
                        ' borders leave gaps, e.g. Bordo0 followed by Bordo2.
                        cStreamWriter.Write("Bordo" & iLoop & "|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        ' Thickness is rounded with the coordinate precision m_iPrecision, not the
                        ' normal precision.
                        cStreamWriter.Write(FormatNumber(cBorder.Thickness, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cNormal.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cNormal.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cNormal.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        ' Material, type, order, start and end placement modes and the position
                        ' note are written as they are, with no decimal-separator conversion.
                        cStreamWriter.Write(cBorder.Materiale & "|")
                        cStreamWriter.Write(cBorder.MaterialType & "|")
                        cStreamWriter.Write(cBorder.Order & "|")
                        cStreamWriter.Write(cBorder.StartPlaceMode & "|")
                        cStreamWriter.Write(cBorder.EndPlaceMode & "|")
                        cStreamWriter.Write(cBorder.PositionNote & "|")
                        cStreamWriter.WriteLine()
                    End If
                End If
            Next

            ' Riscrive il bordo di appoggio
            If cGARDENIAPanel.RefBorder > 0 Then
                Dim cBorder As GARDENIAPannello.Border = cGARDENIAPanel.Borders(cGARDENIAPanel.RefBorder - 1)
                If (Not (cBorder Is Nothing)) Then
                    cBorder.GetStartPoint(dPtX, dPtY, dPtZ)
                    cStartPoint.SetPosition(dPtX, dPtY, dPtZ)
                    cBorder.GetEndPoint(dPtX, dPtY, dPtZ)
                    cEndPoint.SetPosition(dPtX, dPtY, dPtZ)
                    ' Trasla i punti
                    cStartPoint = m_cMtrx.MultiplyByVector(cStartPoint)
                    cEndPoint = m_cMtrx.MultiplyByVector(cEndPoint)
                    ' Traslali all'origine
                    cStartPoint.SubtractVector(m_cOriginPt)
                    cEndPoint.SubtractVector(m_cOriginPt)
                    ' The normal goes through the matrix only, with no origin shift, as for the
                    ' veneer normals.
                    cNormal = cBorder.FaceNormal
                    cNormal = m_cMtrx.MultiplyByVector(cNormal)
                    ' The LatoAppoggio record has the same coordinate and normal fields as a Bordo
                    ' record, without thickness or the descriptive fields.
                    cStreamWriter.Write("LatoAppoggio|")
                    cStreamWriter.Write(FormatNumber(cStartPoint.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cStartPoint.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cStartPoint.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cEndPoint.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cEndPoint.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cEndPoint.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cNormal.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cNormal.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cNormal.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.WriteLine()
                End If
            End If

        End If

    End Sub

#End Region

#Region "*******************  CURVED PART DATA EXPORT  ***********************************"

    ''' <summary>
    ''' Writes the same header, BOM data and [DatiPannello] lines as the generic export, but no
    ''' veneer or border sections, so no geometry is transformed here.
    ''' </summary>
    Private Sub ExportCurvedPanelDataInformations(ByVal cGARDENIAPanel As GARDENIAPannello.Curved, ByVal cStreamWriter As StreamWriter)

        cStreamWriter.WriteLine()
        cStreamWriter.WriteLine("#PartName :" & cGARDENIAPanel.PanelIZElement.Name)

        ExportBOMInfoData(cGARDENIAPanel.PanelIZElement, cStreamWriter)

        cStreamWriter.WriteLine("[DatiPannello]")
        cStreamWriter.WriteLine("Materiale |" & cGARDENIAPanel.Materiale)
        cStreamWriter.WriteLine("Tipo Materiale |" & cGARDENIAPanel.MaterialType)
        cStreamWriter.WriteLine("Prezzo Unitario |" & cGARDENIAPanel.UnitPrice.ToString.Replace(",", "."))
        cStreamWriter.WriteLine("Direzione Vena |" & cGARDENIAPanel.GrainDirection)
        cStreamWriter.WriteLine("Scarto |" & cGARDENIAPanel.Discard.ToString.Replace(",", "."))
        cStreamWriter.WriteLine("OverDim_L |" & cGARDENIAPanel.OverdimOptionL & "|" & cGARDENIAPanel.OverdimValueL)
        cStreamWriter.WriteLine("OverDim_H |" & cGARDENIAPanel.OverdimOptionH & "|" & cGARDENIAPanel.OverdimValueH)
        cStreamWriter.WriteLine("OverDim_S |" & cGARDENIAPanel.OverdimOptionS & "|" & cGARDENIAPanel.OverdimValueS)
        Dim iUM As Integer = 0 : Dim dQuantity As Double
        If (cGARDENIAPanel.getQuantity(iUM, dQuantity)) Then
            cStreamWriter.WriteLine("Unità di Misura |" & iUM)
            cStreamWriter.WriteLine("Quantità |" & dQuantity.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Prezzo Totale |" & cGARDENIAPanel.GetTotalPrice().ToString.Replace(",", "."))
        End If
    End Sub

#End Region

#Region "*******************  GENERIC PART DATA EXPORT  ***********************************"

    ''' <summary>
    ''' For elements that are not panels, only the name line and the BOM data are written.
    ''' </summary>
    Private Sub ExportPartInformations(ByVal cIZelm As interop.ValvaVik.IZElement, ByVal cStreamWriter As StreamWriter)

        'Scrive il nome della parte
        cStreamWriter.WriteLine()
        cStreamWriter.WriteLine("#PartName :" & cIZelm.Name)

        ExportBOMInfoData(cIZelm, cStreamWriter)

    End Sub

#End Region

    ''' <summary>
    ''' The result starts at 1, or at the part's own user-set quantity when that is enabled and
    ''' positive. It is then multiplied by the quantity of each assembly ancestor. For example, a
    ''' part quantity of 2, a parent assembly of 3, a grandparent of 0 and one more assembly of 4
    ''' gives 2*3*4 = 24, because a zero quantity is skipped.
    ''' </summary>
    Private Function GetMultiplierValue(ByVal cIZelement As interop.ValvaVik.IZElement) As Integer
        Dim iMultiplier As Integer = 1
        ' This cast is outside the Try, so an element that is not an IZPart makes the exception
        ' reach the caller.
        Dim cIZPart As interop.ValvaVik.IZPart = CType(cIZelement, interop.ValvaVik.IZPart)
        If cIZPart.UseUserSetBOMQuantity Then
            If cIZPart.UserSetBOMQuantity > 0 Then iMultiplier = cIZPart.UserSetBOMQuantity
        End If
        Dim cParent As interop.ValvaVik.IZElement = cIZelement.GetParent()
        Try
            While True
                If Not (cParent Is Nothing) Then
                    ' The walk stops at the first parent that is not an assembly, so assemblies
                    ' above such a parent are not counted.
                    If cParent.Type = interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cIZAssembly As interop.ValvaVik.IZAssembly = CType(cParent, interop.ValvaVik.IZAssembly)
                        ' Only zero is skipped; any other value, including a negative one, is
                        ' multiplied in.
                        Dim iQuantity As Integer = cIZAssembly.UserSetBOMQuantity
                        If iQuantity <> 0 Then iMultiplier = iMultiplier * iQuantity
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
                ' If an exception occurs while reading a parent, it is swallowed and the
                ' multiplier accumulated up to that point is returned.
                cParent = cParent.GetParent()
            End While
        Catch ex As Exception
        End Try
        Return iMultiplier
    End Function

End Class
