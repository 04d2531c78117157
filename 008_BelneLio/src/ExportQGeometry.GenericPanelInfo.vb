' Writes a panel's description as pipe-separated text sections to a StreamWriter, and checks
' whether a scene shape lies inside a doors assembly. The panel export goes in a fixed order: part
' header and BOM data, then [DatiPannello], then [Impiallacciature] with both covers, then
' [Bordature] with the active edge bands. Each face normal is multiplied by the class matrix
' m_cMtrx. Each edge point is multiplied by m_cMtrx and then has m_cOriginPt subtracted. Linear
' values are rounded to m_iPrecision and normals to m_iNormalPrecision.
Imports System.IO
Imports ICAOCommon
Imports ICAOCommon.Utils
Imports BelneLio.Utils

Partial Public Class ExportQGeometry

    ''' <summary>
    ''' Every decimal value has its commas replaced by dots, so the file uses a dot separator
    ''' whatever the culture. FormatNumber is called with a leading zero, no parentheses for
    ''' negatives and no digit grouping. For example, 0.5 with 2 digits under a comma culture gives
    ''' "0,50", which is written as "0.50". 1234.5 gives "1234.50" rather than a grouped form.
    ''' </summary>
    Private Sub ExportGenericPanelDataInformations(ByVal cGARDENIAPanel As GARDENIAPannello.Generic,
                                                  ByVal cStreamWriter As StreamWriter)

        Dim n As Integer
        Dim l, m, k As Double
        Dim cBorder As GARDENIAPannello.Border
        Dim v2P1 As ICVector4d
        Dim v2P2 As ICVector4d
        Dim v4FNormal As ICVector4d


        cStreamWriter.WriteLine()
        cStreamWriter.WriteLine("#PartName :" & cGARDENIAPanel.PanelIZElement.Name)

        ExportBOMInfoData(cGARDENIAPanel.PanelIZElement, cStreamWriter)

        cStreamWriter.WriteLine("[DatiPannello]")
        cStreamWriter.WriteLine("Materiale |" & cGARDENIAPanel.Materiale)
        cStreamWriter.WriteLine("Tipo Materiale |" & cGARDENIAPanel.MaterialType)
        cStreamWriter.WriteLine("Prezzo Unitario |" & CStr(cGARDENIAPanel.UnitPrice.ToString.Replace(",", ".")))
        cStreamWriter.WriteLine("Direzione Vena |" & CStr(cGARDENIAPanel.GrainDirection))
        cStreamWriter.WriteLine("Scarto |" & CStr(cGARDENIAPanel.Discard.ToString.Replace(",", ".")))

        ' Each OverDim line holds the option and then the value, for the L, H and S directions in
        ' turn.
        cStreamWriter.WriteLine("OverDim_L |" & CStr(cGARDENIAPanel.OverdimOptionL) & "|" &
                                CStr(cGARDENIAPanel.OverdimValueL).Replace(",", "."))

        cStreamWriter.WriteLine("OverDim_H |" & CStr(cGARDENIAPanel.OverdimOptionH) & "|" &
                                CStr(cGARDENIAPanel.OverdimValueH).Replace(",", "."))

        cStreamWriter.WriteLine("OverDim_S |" & CStr(cGARDENIAPanel.OverdimOptionS) & "|" & CStr(cGARDENIAPanel.OverdimValueS).Replace(",", "."))

        ' The unit code n and the quantity q are written as they stand after getQuantity. If
        ' getQuantity returns False, all three quantity and price lines are left out of the
        ' section.
        n = 0
        Dim q As Double
        If cGARDENIAPanel.getQuantity(n, q) Then
            cStreamWriter.WriteLine("Unità di Misura |" & n)
            cStreamWriter.WriteLine("Quantità |" & q.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Prezzo Totale |" & cGARDENIAPanel.GetTotalPrice.ToString.Replace(",", "."))
        End If

        cStreamWriter.WriteLine("[Impiallacciature]")
        v4FNormal = New ICVector4d
        ' Each cover normal is only rotated by m_cMtrx. Unlike the edge points, it is not offset
        ' by m_cOriginPt.
        v4FNormal = cGARDENIAPanel.Cover(0).FaceNormal
        v4FNormal = Me.m_cMtrx.MultiplyByVector(v4FNormal)
        ' A cover line reads
        ' Impiallacciatura<index>|active|material|type|thickness|note|nx|ny|nz|. Every field, the
        ' last included, is followed by a pipe.
        cStreamWriter.Write("Impiallacciatura0|")
        ' The active flag is written as the absolute value of Val(IsActive), so it is never
        ' negative.
        cStreamWriter.Write(CStr(Math.Abs(Val(cGARDENIAPanel.Cover(0).IsActive))) & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).Materiale & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).MaterialType & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).Thickness.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(0).PositionNote & "|")
        cStreamWriter.Write(FormatNumber(v4FNormal.X, Me.m_iNormalPrecision, TriState.True,
                                         TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(v4FNormal.Y, Me.m_iNormalPrecision, TriState.True,
                                         TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(v4FNormal.Z, Me.m_iNormalPrecision, TriState.True,
                                         TriState.False, TriState.False).Replace(",", ".") & "|")
        cStreamWriter.WriteLine()
        v4FNormal = cGARDENIAPanel.Cover(1).FaceNormal
        v4FNormal = Me.m_cMtrx.MultiplyByVector(v4FNormal)
        cStreamWriter.Write("Impiallacciatura1|")
        cStreamWriter.Write(CStr(Math.Abs(Val(cGARDENIAPanel.Cover(1).IsActive))) & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).Materiale & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).MaterialType & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).Thickness.ToString.Replace(",", ".") & "|")
        cStreamWriter.Write(cGARDENIAPanel.Cover(1).PositionNote & "|")
        cStreamWriter.Write(FormatNumber(v4FNormal.X, Me.m_iNormalPrecision, TriState.True, TriState.False,
                                         TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(v4FNormal.Y, Me.m_iNormalPrecision, TriState.True, TriState.False,
                                         TriState.False).Replace(",", ".") & "|")
        cStreamWriter.Write(FormatNumber(v4FNormal.Z, Me.m_iNormalPrecision, TriState.True, TriState.False,
                                         TriState.False).Replace(",", ".") & "|")

        cStreamWriter.WriteLine()
        ' RefCover is 1-based, so RefCover = 2 picks Cover(1). A value of 0 or less writes no
        ' PianoAppoggio line. This line gets no line break of its own; it is ended by the
        ' WriteLine that opens [Bordature].
        If cGARDENIAPanel.RefCover > 0 Then
            v4FNormal = cGARDENIAPanel.Cover(cGARDENIAPanel.RefCover - 1).FaceNormal
            v4FNormal = Me.m_cMtrx.MultiplyByVector(v4FNormal)
            cStreamWriter.Write("PianoAppoggio|")
            cStreamWriter.Write(FormatNumber(v4FNormal.X, Me.m_iNormalPrecision, TriState.True, TriState.False,
                                             TriState.False).Replace(",", ".") & "|")
            cStreamWriter.Write(FormatNumber(v4FNormal.Y, Me.m_iNormalPrecision, TriState.True, TriState.False,
                                             TriState.False).Replace(",", ".") & "|")
            cStreamWriter.Write(FormatNumber(v4FNormal.Z, Me.m_iNormalPrecision, TriState.True, TriState.False,
                                             TriState.False).Replace(",", ".") & "|")
        End If

        ' When Borders is Nothing, the whole [Bordature] section is omitted.
        If cGARDENIAPanel.Borders IsNot Nothing Then
            cStreamWriter.WriteLine()
            cStreamWriter.WriteLine("[Bordature]")

            n = 0
            ' The loop stops at Length - 2, so the last array element is never counted. With
            ' Length 5, only indices 0 to 3 are checked. NElementi must use the same bounds and
            ' the same null and IsActive filters as the writing loop below, so that it equals the
            ' number of Bordo lines.
            For i = 0 To cGARDENIAPanel.Borders.Length - 2
                cBorder = cGARDENIAPanel.Borders(i)
                If (cBorder IsNot Nothing) Then
                    If cBorder.IsActive Then
                        n += 1
                    End If
                End If
            Next
            cStreamWriter.WriteLine("NElementi|" & n)

            ' These vectors are reused for every border and again for the reference edge. Each one
            ' is overwritten through SetPosition or by the result of MultiplyByVector.
            v2P1 = New ICVector4d
            v2P2 = New ICVector4d
            v4FNormal = New ICVector4d
            For i = 0 To cGARDENIAPanel.Borders.Length - 2

                cBorder = cGARDENIAPanel.Borders(i)
                If (cBorder IsNot Nothing) Then
                    If (cBorder.IsActive) Then

                        ' GetStartPoint and GetEndPoint return the coordinates through l, m and k,
                        ' which are then loaded into the vectors.
                        cBorder.GetStartPoint(l, m, k)
                        v2P1.SetPosition(l, m, k)
                        cBorder.GetEndPoint(l, m, k)
                        v2P2.SetPosition(l, m, k)

                        v2P1 = Me.m_cMtrx.MultiplyByVector(v2P1)
                        v2P2 = Me.m_cMtrx.MultiplyByVector(v2P2)

                        ' The origin is subtracted after the transform, so m_cOriginPt must be
                        ' given in the transformed frame. The exported points are relative to it.
                        v2P1.SubtractVector(Me.m_cOriginPt)
                        v2P2.SubtractVector(Me.m_cOriginPt)

                        v4FNormal = cBorder.FaceNormal
                        v4FNormal = Me.m_cMtrx.MultiplyByVector(v4FNormal)

                        ' The label uses the array index i, not a running count, so numbers can
                        ' skip. If Borders(1) is inactive, the lines read Bordo0 and then Bordo2.
                        cStreamWriter.Write("Bordo" & i & "|")
                        ' Field order: start x y z, end x y z, thickness (all at m_iPrecision),
                        ' then normal x y z at m_iNormalPrecision. After these come material,
                        ' type, order, start and end place modes, and the note.
                        cStreamWriter.Write(FormatNumber(v2P1.X, Me.m_iPrecision, TriState.True, TriState.False,
                                                         TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v2P1.Y, Me.m_iPrecision, TriState.True, TriState.False,
                                                         TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v2P1.Z, Me.m_iPrecision, TriState.True, TriState.False,
                                                         TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v2P2.X, Me.m_iPrecision, TriState.True, TriState.False,
                                                         TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v2P2.Y, Me.m_iPrecision, TriState.True, TriState.False,
                                                         TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v2P2.Z, Me.m_iPrecision, TriState.True, TriState.False,
                                                         TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(cBorder.Thickness, Me.m_iPrecision, TriState.True,
                                                         TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v4FNormal.X, Me.m_iNormalPrecision, TriState.True,
                                                         TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v4FNormal.Y, Me.m_iNormalPrecision, TriState.True,
                                                         TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(v4FNormal.Z, Me.m_iNormalPrecision, TriState.True,
                                                         TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(cBorder.Materiale & "|")
                        cStreamWriter.Write(cBorder.MaterialType & "|")
                        cStreamWriter.Write(CStr(cBorder.Order) & "|")
                        cStreamWriter.Write(CStr(cBorder.StartPlaceMode) & "|")
                        cStreamWriter.Write(CStr(cBorder.EndPlaceMode) & "|")
                        cStreamWriter.Write(cBorder.PositionNote & "|")
                        cStreamWriter.WriteLine()
                    End If
                End If
            Next

            ' RefBorder is 1-based and indexes Borders directly, so RefBorder = 3 uses Borders(2).
            ' It can reach the last element that the loops skip. The border's IsActive flag is not
            ' checked here.
            If cGARDENIAPanel.RefBorder > 0 Then
                cBorder = cGARDENIAPanel.Borders(cGARDENIAPanel.RefBorder - 1)

                If (cBorder IsNot Nothing) Then

                    cBorder.GetStartPoint(l, m, k)
                    v2P1.SetPosition(l, m, k)
                    cBorder.GetEndPoint(l, m, k)
                    v2P2.SetPosition(l, m, k)

                    v2P1 = Me.m_cMtrx.MultiplyByVector(v2P1)
                    v2P2 = Me.m_cMtrx.MultiplyByVector(v2P2)

                    v2P1.SubtractVector(Me.m_cOriginPt)
                    v2P2.SubtractVector(Me.m_cOriginPt)

                    v4FNormal = cBorder.FaceNormal
                    v4FNormal = Me.m_cMtrx.MultiplyByVector(v4FNormal)

                    ' The LatoAppoggio line has the same point and normal fields as a Bordo line
                    ' but no thickness, material or placement data.
                    cStreamWriter.Write("LatoAppoggio|")
                    cStreamWriter.Write(FormatNumber(v2P1.X, Me.m_iPrecision, TriState.True, TriState.False,
                                                     TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v2P1.Y, Me.m_iPrecision, TriState.True, TriState.False,
                                                     TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v2P1.Z, Me.m_iPrecision, TriState.True, TriState.False,
                                                     TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v2P2.X, Me.m_iPrecision, TriState.True, TriState.False,
                                                     TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v2P2.Y, Me.m_iPrecision, TriState.True, TriState.False,
                                                     TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v2P2.Z, Me.m_iPrecision, TriState.True, TriState.False,
                                                     TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v4FNormal.X, Me.m_iNormalPrecision, TriState.True,
                                                     TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v4FNormal.Y, Me.m_iNormalPrecision, TriState.True,
                                                     TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(v4FNormal.Z, Me.m_iNormalPrecision, TriState.True,
                                                     TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.WriteLine()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes only the blank line, the #PartName header and the BOM data. This is the same opening
    ''' as the panel export, but no panel sections follow.
    ''' </summary>
    Private Sub ExportPartInformations(ByVal cIZelm As interop.ValvaVik.IZElement,
                                      ByVal cStreamWriter As System.IO.StreamWriter)

        cStreamWriter.WriteLine()
        cStreamWriter.WriteLine("#PartName :" & cIZelm.Name)

        ExportBOMInfoData(cIZelm, cStreamWriter)

    End Sub


    ''' <summary>
    ''' Walks up the scene hierarchy with SceneUtils.GetShapeParent, starting from the shape's
    ''' parent, so the shape itself is never tested. It returns True at the first ancestor for which
    ''' Utils.IsDoorsAssembly is true.
    ''' </summary>
    Private Function IsShapesInsideDoorAssembly(ByVal objShape As Object) As Boolean

        Dim bReturnValue As Boolean = False

        Dim cSceneUtils As New SceneUtils
        Dim objParent As Object = objShape


        ' The loop has no depth limit. It ends only on a match, when a parent of Nothing is
        ' reached, or when an exception is raised.
        Do
            Try

                objParent = cSceneUtils.GetShapeParent(objParent)
                If objParent IsNot Nothing Then
                    If Utils.IsDoorsAssembly(objParent) Then
                        bReturnValue = True
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Catch ex As Exception
                Exit Do
            End Try

        Loop

        Return bReturnValue

    End Function

End Class
