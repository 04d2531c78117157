' Writes one panel's data to an open text stream as a "#PartName" header, then bracketed sections
' of "|"-separated fields: panel data, two cover records, an optional support-plane normal, and,
' when borders exist, edge records plus an optional reference edge. ExportBOMInfoData writes
' between the header and "[DatiPannello]". All geometry passes through the shared m_cMtrx, and
' positions are also shifted by m_cOriginPt, so both must be set before this runs. Numbers are
' written with m_iPrecision (positions, thickness) or m_iNormalPrecision (normals), with commas
' turned into dots so the output does not depend on the current culture's decimal separator.
Imports System.Security
Imports OKEPannello
Imports OKEDrill
Imports CydeZo
Imports SollaTra
Imports ICAOCommon
Imports OikemaMain
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class ExportToQCAM

#Region "Membri"

    'Punto origine e matrice di spostamento dell'origine

    'gestione del numero di cifre significative

#End Region

#Region "Export delle informazioni caricate dal foglio Excel"

    ''' <summary>
    ''' Writes the panel sections in a fixed order. Cover(0) and Cover(1) are read unconditionally,
    ''' so the panel must expose at least two covers.
    ''' </summary>
    Private Sub ExportPanelDataInformations(cOKEPanel As Pannello, _
                                            cStreamWriter As System.IO.StreamWriter)

        ' The blank line separates this panel's block from whatever was written before it on the
        ' same stream.
        cStreamWriter.WriteLine()
        cStreamWriter.WriteLine("#PartName :" & cOKEPanel.PanelIZElement.Name)

        'scrittura dati tecnici del pannello
        ExportBOMInfoData(cOKEPanel.PanelIZElement, cStreamWriter)

        cStreamWriter.WriteLine("[DatiPannello]")
        cStreamWriter.WriteLine("Materiale |" & cOKEPanel.Materiale)
        cStreamWriter.WriteLine("Tipo Materiale |" & cOKEPanel.MaterialType)
        ' ToString follows the current culture, so on a comma-decimal system 12,5 is written as
        ' 12.5.
        cStreamWriter.WriteLine("Prezzo Unitario |" & cOKEPanel.UnitPrice.ToString.Replace(",", "."))
        cStreamWriter.WriteLine("Direzione Vena |" & cOKEPanel.GrainDirection)
        cStreamWriter.WriteLine("Scarto |" & cOKEPanel.Discard.ToString.Replace(",", "."))
        ' The option and the value are joined by an extra "|", so each OverDim line carries two
        ' fields after its label.
        cStreamWriter.WriteLine("OverDim_L |" & cOKEPanel.OverdimOptionL & "|" & cOKEPanel.OverdimValueL)
        cStreamWriter.WriteLine("OverDim_H |" & cOKEPanel.OverdimOptionH & "|" & cOKEPanel.OverdimValueH)
        cStreamWriter.WriteLine("OverDim_S |" & cOKEPanel.OverdimOptionS & "|" & cOKEPanel.OverdimValueS)

        ' --OKE3.1-- modifiche per export tipo unità di misura e quantità
        ' ------------
        Dim iTipo As Integer = 0
        Dim dQuantita As Double
        ' Only when getQuantity returns True are the unit, quantity and total price lines written;
        ' otherwise all three lines are left out.
        If cOKEPanel.getQuantity(iTipo, dQuantita) Then
            cStreamWriter.WriteLine("Unità di Misura |" & iTipo)
            cStreamWriter.WriteLine("Quantità |" & dQuantita.ToString.Replace(",", "."))
            'Prezzo Totale
            cStreamWriter.WriteLine("Prezzo Totale |" & cOKEPanel.GetTotalPrice.ToString.Replace(",", "."))
        End If

        'salvataggio informazioni Impiallacciatura
        cStreamWriter.WriteLine("[Impiallacciature]")

        'FaceNormal dell'impiallacciatura 0
        Dim cFaceNormal As New ICVector4d
        cFaceNormal = cOKEPanel.Cover(0).FaceNormal
        ' The normal is only multiplied by the matrix and never shifted by m_cOriginPt, because it
        ' is a direction and not a position.
        cFaceNormal = m_cMtrx.MultiplyByVector(cFaceNormal)

        ' Every field, including the last, is followed by "|", so each record line ends with a
        ' trailing separator.
        cStreamWriter.Write("Impiallacciatura0|")
        ' Abs keeps the flag non-negative, so a value of -1 is written as 1.
        cStreamWriter.Write(Math.Abs(Val(cOKEPanel.Cover(0).IsActive)) & "|")
        cStreamWriter.Write(cOKEPanel.Cover(0).Materiale & "|")
        cStreamWriter.Write(cOKEPanel.Cover(0).MaterialType & "|")
        cStreamWriter.Write(cOKEPanel.Cover(0).Thickness.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cOKEPanel.Cover(0).GrainDirection.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cOKEPanel.Cover(0).PositionNote & "|")
        ' In FormatNumber, -1 keeps the leading zero, the first 0 writes negatives with a minus
        ' sign instead of parentheses, and the second 0 turns off digit grouping. For example, 0.5
        ' at precision 3 becomes "0.500".
        cStreamWriter.Write(FormatNumber(cFaceNormal.X, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cFaceNormal.Y, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cFaceNormal.Z, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
        cStreamWriter.WriteLine()

        'FaceNormal dell'impiallacciatura 1
        cFaceNormal = cOKEPanel.Cover(1).FaceNormal
        cFaceNormal = m_cMtrx.MultiplyByVector(cFaceNormal)

        cStreamWriter.Write("Impiallacciatura1|")
        cStreamWriter.Write(Math.Abs(Val(cOKEPanel.Cover(1).IsActive)) & "|")
        cStreamWriter.Write(cOKEPanel.Cover(1).Materiale & "|")
        cStreamWriter.Write(cOKEPanel.Cover(1).MaterialType & "|")
        cStreamWriter.Write(cOKEPanel.Cover(1).Thickness.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cOKEPanel.Cover(1).GrainDirection.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cOKEPanel.Cover(1).PositionNote & "|")
        cStreamWriter.Write(FormatNumber(cFaceNormal.X, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cFaceNormal.Y, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(cFaceNormal.Z, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
        cStreamWriter.WriteLine()

        'vettore normale impiallacciatura di riferimento in piano di appoggio
        If cOKEPanel.RefCover > 0 Then

            ' RefCover is 1-based: a value of 1 selects Cover(0), and 0 or less means no support
            ' plane is written.
            cFaceNormal = cOKEPanel.Cover(cOKEPanel.RefCover - 1).FaceNormal
            cFaceNormal = m_cMtrx.MultiplyByVector(cFaceNormal)

            cStreamWriter.Write("PianoAppoggio|")
            cStreamWriter.Write(FormatNumber(cFaceNormal.X, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
            cStreamWriter.Write(FormatNumber(cFaceNormal.Y, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
            ' No line end is written here. The WriteLine that opens the border block ends this
            ' record.
            cStreamWriter.Write(FormatNumber(cFaceNormal.Z, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")

        End If

        ' The whole border section, including the reference edge, is skipped when the panel has no
        ' border array.
        If Not cOKEPanel.Borders Is Nothing Then

            cStreamWriter.WriteLine()
            cStreamWriter.WriteLine("[Bordature]")

            Dim iActiveEdgesNums As Integer = 0
            Dim sx, sy, sz As Double
            ' The loop stops at Length - 2, so the last array element is never counted or
            ' exported. The same bound is used in the write loop below.
            For i As Integer = 0 To cOKEPanel.Borders.Length - 2
                Dim cEdge As Border = cOKEPanel.Borders(i)
                If Not cEdge Is Nothing Then
                    If cEdge.IsActive Then iActiveEdgesNums += 1
                End If
            Next
            ' The count covers the same non-null, active edges in the same index range as the loop
            ' below, so it equals the number of "Bordo" lines that follow.
            cStreamWriter.WriteLine("NElementi|" & iActiveEdgesNums)

            Dim cStartPoint As New ICVector4d
            Dim cEndPoint As New ICVector4d
            Dim cFaceNormal_L As New ICVector4d

            For i As Integer = 0 To cOKEPanel.Borders.Length - 2

                Dim cEdge As Border = cOKEPanel.Borders(i)

                If Not cEdge Is Nothing Then

                    If cEdge.IsActive Then

                        ' sx, sy and sz are shared scratch variables that GetStartPoint and
                        ' GetEndPoint overwrite on each call.
                        cEdge.GetStartPoint(sx, sy, sz)
                        cStartPoint.SetPosition(sx, sy, sz)

                        cEdge.GetEndPoint(sx, sy, sz)
                        cEndPoint.SetPosition(sx, sy, sz)

                        ' The points are transformed first and the origin is subtracted
                        ' afterwards, so m_cOriginPt is taken in the transformed frame. For
                        ' example, with an identity matrix, a point (10,0,0) and an origin
                        ' (2,0,0), the result is (8,0,0).
                        cStartPoint = m_cMtrx.MultiplyByVector(cStartPoint)
                        cEndPoint = m_cMtrx.MultiplyByVector(cEndPoint)

                        cStartPoint.SubtractVector(m_cOriginPt)
                        cEndPoint.SubtractVector(m_cOriginPt)

                        cFaceNormal_L = cEdge.FaceNormal
                        cFaceNormal_L = m_cMtrx.MultiplyByVector(cFaceNormal_L)

                        '-----------------
                        'scrittura bordo
                        cStreamWriter.Write("Bordo" & i & "|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.X, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")     'Coordinate punto iniziale
                        cStreamWriter.Write(FormatNumber(cStartPoint.Y, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.Z, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.X, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")       'Coordinate punto finale
                        cStreamWriter.Write(FormatNumber(cEndPoint.Y, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.Z, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        ' Edge thickness uses the coordinate precision, not the normal precision.
                        cStreamWriter.Write(FormatNumber(cEdge.Thickness, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")  'Spessore
                        cStreamWriter.Write(FormatNumber(cFaceNormal_L.X, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")        'Coordinate F. Normal
                        cStreamWriter.Write(FormatNumber(cFaceNormal_L.Y, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cFaceNormal_L.Z, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(cEdge.Materiale & "|")                          'Materiale bordo
                        cStreamWriter.Write(cEdge.MaterialType & "|")                       'Tipo materiale del bordo
                        cStreamWriter.Write(cEdge.Order & "|")                              'Ordine dall'origine nel profilo
                        cStreamWriter.Write(cEdge.StartPlaceMode & "|")                     'Modo di montaggio sul punto iniziale
                        cStreamWriter.Write(cEdge.EndPlaceMode & "|")                       'Modo di montaggio sul punto finale

                        'posizione dell'edge (a,b,c,an)
                        cStreamWriter.Write(cEdge.PositionNote & "|")

                        cStreamWriter.WriteLine()

                    End If

                End If

            Next

            'comando di solo riferimento sul lato di appoggio
            If cOKEPanel.RefBorder > 0 Then

                ' RefBorder is 1-based. This bound limits the lookup to indices 0 to Length - 2,
                ' the same range the edge loop exports.
                If cOKEPanel.RefBorder <= cOKEPanel.Borders.Length - 1 Then

                    Dim cEdge As Border = Nothing

                    ' Any exception from the lookup is swallowed and leaves cEdge as Nothing, so
                    ' the reference line is simply omitted.
                    Try
                        cEdge = cOKEPanel.Borders(cOKEPanel.RefBorder - 1)

                    Catch ex As Exception

                    End Try

                    ' The reference edge is written whether or not it is active. It goes through
                    ' the same transform and origin shift as the edges above.
                    If Not cEdge Is Nothing Then

                        cEdge.GetStartPoint(sx, sy, sz)
                        cStartPoint.SetPosition(sx, sy, sz)

                        cEdge.GetEndPoint(sx, sy, sz)
                        cEndPoint.SetPosition(sx, sy, sz)

                        cStartPoint = m_cMtrx.MultiplyByVector(cStartPoint)
                        cEndPoint = m_cMtrx.MultiplyByVector(cEndPoint)

                        cStartPoint.SubtractVector(m_cOriginPt)
                        cEndPoint.SubtractVector(m_cOriginPt)

                        cFaceNormal_L = cEdge.FaceNormal
                        cFaceNormal_L = m_cMtrx.MultiplyByVector(cFaceNormal_L)

                        '-----------------
                        'scrittura bordo
                        cStreamWriter.Write("LatoAppoggio|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.X, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")     'Coordinate punto iniziale
                        cStreamWriter.Write(FormatNumber(cStartPoint.Y, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cStartPoint.Z, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.X, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")       'Coordinate punto finale
                        cStreamWriter.Write(FormatNumber(cEndPoint.Y, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cEndPoint.Z, m_iPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cFaceNormal_L.X, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")        'Coordinate F. Normal
                        cStreamWriter.Write(FormatNumber(cFaceNormal_L.Y, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cFaceNormal_L.Z, m_iNormalPrecision, -1, 0, 0).Replace(",", ".") & "|")

                        ' This ends the reference-edge record. When no reference edge is written,
                        ' the stream is left right after the last edge line.
                        cStreamWriter.WriteLine()

                    End If

                End If

            End If

        End If

    End Sub

#End Region

End Class
