' Writes the multi-hole components of the current part to a pipe-separated export stream. It walks
' the shapes in the part's first history component, starting at the second, and keeps those whose
' variable component carries the expected pair of name tags. For each one it writes a header line
' and then one line per series, giving the first and last hole positions after the shared matrix
' m_cMtrx is applied and the origin m_cOriginPt is subtracted. Option Strict Off is needed because
' shapes and variables are reached through late-bound Object members.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ICAOCommon
Imports DordaTra

Partial Public Class ExportQGeometry

    ''' <summary>
    ''' Returns True when every matching shape has been written. On any exception it returns False
    ''' and shows a message box. Lines already written to the stream are not removed.
    ''' </summary>
    Private Function ExportMultiHoles(ByVal cStreamWriter As System.IO.StreamWriter) As Boolean
        Try
            Dim oIsplitShape As Object
            Dim oIVariable As Object
            ' Subtracted from every hole position so that series coordinates are relative to the
            ' export origin. The normal written in the header is not shifted by it.
            Dim cOrigin As ICVector4d = m_cOriginPt
            Dim iCountRef As Integer
            Dim i As Integer
            Dim j As Integer
            Dim vValue
            Dim iX, iY As Integer
            Dim dSerieT As Double
            Dim dTotSerieN As Double
            Dim dHoleSpacingX As Double
            Dim dHoleSpacingY As Double
            Dim dOffSetX As Double
            Dim dOffSetY As Double

            Dim dMprPosX As Double
            Dim dMprPosY As Double
            Dim dMprPosZ As Double
            Dim sSY As Double
            Dim sSX As Double
            Dim sSZ As Double


            ' The loop bound is the number of shapes under the first history item.
            iCountRef = m_objTShapePart.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
            ' Starts at 2, so the first shape in that history list is never examined.
            For i = 2 To iCountRef
                With m_objTShapePart.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1)
                    With .Shapes
                        vValue = .Item(i)
                        oIsplitShape = vValue
                    End With
                    With oIsplitShape
                        ' Shapes without a variable component are passed over silently.
                        If .Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                            oIVariable = .Components(EyeShapeComponentTypes.triVariable).Item(1)
                            ' Both name slots, 0 and 1, must match. A shape with only one matching
                            ' tag is not exported.
                            If oIVariable.Variable(EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" And oIVariable.Variable(EyeVariableComponentVariables.triName, 1).value = "MHoleComponent" Then
                                Dim iHoleType As Integer
                                Dim dSuperElevation As Double = 0
                                Dim dSectionID2 As Double = 0
                                Dim dHoleID As Double = 0

                                Dim iCodSerie As Integer
                                Dim iDefForo As Integer

                                iHoleType = CInt(oIVariable.Variable(EyeVariableComponentVariables.triNumber, 1).value)
                                dSerieT = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 11).value
                                dTotSerieN = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 17).value
                                iCodSerie = CInt(oIVariable.Variable(EyeVariableComponentVariables.triNumber, 28).value)
                                ' When this flag slot is set, slot 30 replaces slot 28 as the
                                ' number of holes per series. The same flag later switches the Y
                                ' offset source and forces a single series per row.
                                If oIVariable.Variable(EyeVariableComponentVariables.triNumber, 19).value Then
                                    iCodSerie = CInt(oIVariable.Variable(EyeVariableComponentVariables.triNumber, 30).value)
                                End If
                                ' A count of zero or less would make the tray indices below zero
                                ' or negative. Such shapes are skipped entirely and nothing is
                                ' written for them.
                                If iCodSerie <= 0 Then
                                    GoTo NEXT_I
                                End If

                                iDefForo = CInt(oIVariable.Variable(EyeVariableComponentVariables.triNumber, 20).value)
                                dHoleSpacingX = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 21).value
                                dHoleSpacingY = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 22).value
                                ' The super-elevation is read only for a non-zero definition mode.
                                ' Modes 1 and 3 also read slot 24, and modes 2 and above read slot
                                ' 25. Values that are not read stay 0 in the output, so the header
                                ' always has the same number of fields.
                                If iDefForo <> 0 Then
                                    dSuperElevation = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 23).value
                                    If iDefForo = 1 Or iDefForo = 3 Then
                                        dSectionID2 = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 24).value()
                                    End If
                                    If iDefForo >= 2 Then
                                        dHoleID = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 25).value()
                                    End If
                                End If
                                dOffSetX = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 26).value()
                                dOffSetY = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 27).value()
                                If oIVariable.Variable(EyeVariableComponentVariables.triNumber, 19).value Then
                                    dOffSetY = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 8).value()
                                End If

                                ' GetNormal fills the three doubles by reference. The result is
                                ' transformed by m_cMtrx but not shifted by the origin.
                                .GetNormal(dMprPosX, dMprPosY, dMprPosZ)

                                Dim cTraslation As New ICVector4d
                                cTraslation.SetPosition(dMprPosX, dMprPosY, dMprPosZ)
                                cTraslation = m_cMtrx.MultiplyByVector(cTraslation)

                                Dim bSingleSerie As Boolean = oIVariable.Variable(EyeVariableComponentVariables.triNumber, 19).value
                                ' A zero series count or the single-series flag is treated as 1.
                                ' For example, dSerieT = 0 and dTotSerieN = 3 gives NSerieFori 3
                                ' and three series lines.
                                If dSerieT = 0 Or bSingleSerie Then
                                    dSerieT = 1
                                End If

                                cStreamWriter.WriteLine("#IShape Name :|" & oIsplitShape.name)
                                cStreamWriter.WriteLine("NSerieFori|" & dSerieT * dTotSerieN)
                                cStreamWriter.Write("DefForo|" & iDefForo & "|")

                                ' Each number is formatted with a leading zero, no parentheses for
                                ' negatives and no digit grouping. A comma is then replaced with a
                                ' dot, so the decimal separator is a dot whatever the locale.
                                cStreamWriter.Write(FormatNumber((dHoleSpacingX), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((dHoleSpacingY), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((dSuperElevation), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((dSectionID2), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((dHoleID), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((dOffSetX), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")

                                ' The normal uses m_iNormalPrecision, whereas distances and
                                ' positions use m_iPrecision.
                                cStreamWriter.Write(FormatNumber((cTraslation.X), m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((cTraslation.Y), m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber((cTraslation.Z), m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")

                                ' The hole type is the last header field and has no trailing pipe.
                                cStreamWriter.Write(iHoleType)
                                cStreamWriter.WriteLine()

                                Dim oIcShape As New ICShape
                                Dim mtrxSizeboxToTransform As ICMatrix4d

                                oIcShape.Shape = oIsplitShape
                                Dim mtrxTransform As ICMatrix4d
                                ' The sizebox-to-parent transform is taken once from the
                                ' multi-hole shape itself and reused for every child hole below.
                                mtrxSizeboxToTransform = oIcShape.SizeboxToParentTransform
                                mtrxSizeboxToTransform.GetTranslation(sSX, sSY, sSZ)

                                Dim cTraslationPt0 As New ICVector4d
                                Dim cTraslationPt1 As New ICVector4d

                                ' j numbers the series across both loops and drives the tray
                                ' indices. With dSerieT = 2 and dTotSerieN = 3 it runs from 1 to
                                ' 6.
                                j = 1

                                ' CInt rounds the double counts. A total of 0 writes the header
                                ' but no series lines.
                                For iY = 1 To CInt(dTotSerieN)
                                    For iX = 1 To CInt(dSerieT)
                                        Dim iPosTray0 As Integer
                                        Dim iPosTray1 As Integer

                                        Dim vMult0 As Object
                                        Dim vMult1 As Object

                                        ' Each series takes a block of iCodSerie consecutive child
                                        ' shapes, and the first and last of the block are
                                        ' exported. For example, with iCodSerie = 4, series 1 uses
                                        ' shapes 1 and 4 and series 2 uses shapes 5 and 8.
                                        iPosTray0 = (j - 1) * iCodSerie + 1
                                        iPosTray1 = (iPosTray0 - 1) + iCodSerie
                                        ' The child shapes come from the history of the multi-hole
                                        ' shape, not from the part-level list used by the outer
                                        ' loop.
                                        vMult0 = oIsplitShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iPosTray0)
                                        oIcShape.Shape = vMult0
                                        mtrxTransform = oIcShape.PositionTransform
                                        mtrxTransform.GetTranslation(sSX, sSY, sSZ)
                                        ' The child's position is combined with the shared sizebox
                                        ' transform, and the translation is read from the product.
                                        mtrxTransform.MultiplySelfByMatrix(mtrxSizeboxToTransform)
                                        mtrxTransform.GetTranslation(sSX, sSY, sSZ)
                                        cTraslationPt0.SetPosition((sSX), (sSY), (sSZ))
                                        ' The same matrix applied to the normal maps the point
                                        ' into the export frame before the origin is removed.
                                        cTraslationPt0 = m_cMtrx.MultiplyByVector(cTraslationPt0)
                                        cTraslationPt0.SubtractVector(cOrigin)

                                        ' This is the last hole of the same block and is processed
                                        ' exactly like the first.
                                        vMult1 = oIsplitShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iPosTray1)
                                        oIcShape.Shape = vMult1
                                        mtrxTransform = oIcShape.PositionTransform
                                        mtrxTransform.GetTranslation(sSX, sSY, sSZ)
                                        mtrxTransform.MultiplySelfByMatrix(mtrxSizeboxToTransform)
                                        mtrxTransform.GetTranslation(sSX, sSY, sSZ)
                                        cTraslationPt1.SetPosition((sSX), (sSY), (sSZ))
                                        cTraslationPt1 = m_cMtrx.MultiplyByVector(cTraslationPt1)
                                        cTraslationPt1.SubtractVector(cOrigin)

                                        cStreamWriter.Write("Serie_" & j & "|")
                                        cStreamWriter.Write(FormatNumber((cTraslationPt0.X), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber((cTraslationPt0.Y), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber((cTraslationPt0.Z), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber((cTraslationPt1.X), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber((cTraslationPt1.Y), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber((cTraslationPt1.Z), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        ' The holes-per-series count and the Y offset close each
                                        ' series line. The Y offset has no trailing pipe.
                                        cStreamWriter.Write(iCodSerie & "|")
                                        cStreamWriter.Write(FormatNumber((dOffSetY), m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))

                                        cStreamWriter.WriteLine()
                                        j += 1
                                    Next
                                Next

                            End If
                        End If
                    End With
                End With
' GoTo lands here so that a skipped shape still advances to the next i.
NEXT_I:
            Next i

            ExportMultiHoles = True
        Catch myException As Exception
            ' The message includes the full exception text and the INI file being processed, so
            ' the failure can be traced to its configuration.
            MessageBox.Show("Error " & myException.ToString _
                        & vbCrLf & vbCrLf & "In ElriNia.ExportMultiHoles" _
                        & vbCrLf & "Elaborating " & m_strExportINIFile, _
                         "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExportMultiHoles = False
        End Try
    End Function

End Class
