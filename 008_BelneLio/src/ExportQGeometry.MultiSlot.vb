' Writes a part's multi-slot features into a pipe-delimited text export. ExportMultiSlot walks the
' part's history and picks child shapes whose variable component marks them as multi-slots. For
' each one it writes a DefMultiFresata header with normal, origin and pass values, the first
' slot's profile through ExportProfile, a count line, and one start-point block per unsuppressed
' slot. Coordinates go through the class matrix m_cMtrx, and start points are measured from
' m_cOriginPt, so both must be set before the call.
Imports System.IO
Imports System.Windows.Forms
Imports ICAOCommon
Imports DordaTra
Partial Public Class ExportQGeometry

#Region "MultiFresa"

    ''' <summary>
    ''' Appends to the caller's writer. Any exception is caught, reported in a message box and
    ''' turned into False, so text written before the failure stays in the stream.
    ''' </summary>
    Private Function ExportMultiSlot(ByVal cStreamWriter As StreamWriter) As Boolean
        Dim i As Integer
        Dim objTempShape As Object, objRightShape As Object
        Dim cOriginPt As ICVector4d, cNormalPt As ICVector4d
        Dim cMultiSlotTransform As ICMatrix4d

        cOriginPt = New ICVector4d
        ' Start points written further down have this point subtracted from them.
        cOriginPt = m_cOriginPt

        Try
            ' Counts the shapes of the part's first history component.
            Dim iShapesCount As Integer = m_objTShapePart.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
            ' Starts at 2, so the first shape in the history is never checked as a multi-slot.
            For i = 2 To iShapesCount
                objTempShape = m_objTShapePart.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(i)
                ' Shapes with no variable component are skipped.
                If objTempShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                    objRightShape = objTempShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                    ' Both name entries must match. VB's And does not short-circuit, so both
                    ' Variable lookups always run.
                    If (objRightShape.Variable(EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" And objRightShape.Variable(EyeVariableComponentVariables.triName, 1).value = "MSlotComponent") Then
                        Dim cMultiSlot As New ICShape
                        Dim dNormX As Double, dNormY As Double, dNormZ As Double
                        Dim i_MultiSlotNTool As Integer, i_MultiSlotNSweeps As Integer, i_MultiSlotNExtrusions As Integer, dMultiSlotAng As Double, dMultiSlotMaxDepth As Double, dMultiSlotMaxPass As Double, dMultiSlotCurPass As Double
                        i_MultiSlotNTool = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 1).value
                        i_MultiSlotNSweeps = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 11).value
                        i_MultiSlotNExtrusions = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 34).value
                        dMultiSlotAng = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 8).value
                        dMultiSlotMaxDepth = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 20).value
                        dMultiSlotMaxPass = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 21).value
                        dMultiSlotCurPass = objRightShape.Variable(EyeVariableComponentVariables.triNumber, 22).value
                        ' With zero or negative sweeps nothing at all is written for this shape.
                        If i_MultiSlotNSweeps > 0 Then
                            cMultiSlot.Shape = objTempShape
                            ' Maps the multi-slot's sizebox into its parent's frame. The slot
                            ' origin and each slot's start point both pass through it.
                            cMultiSlotTransform = cMultiSlot.SizeboxToParentTransform
                            cMultiSlotTransform.Epsilon = 0.0001
                            objTempShape.GetNormal(dNormX, dNormY, dNormZ)
                            cNormalPt = New ICVector4d
                            cNormalPt.SetPosition(dNormX, dNormY, dNormZ)
                            ' The normal goes through m_cMtrx only, not through the multi-slot
                            ' transform.
                            cNormalPt = m_cMtrx.MultiplyByVector(cNormalPt)
                            Dim cOrigin As New ICVector4d
                            ' Counts unsuppressed child slots. It is reset and reused by the
                            ' second pass.
                            Dim iSlotCounter As Integer = 0
                            Dim objSlotShape As Object = Nothing
                            Dim dSlotDistUp As Double
                            Dim iShapesCount2 As Integer = objTempShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                            For j = 1 To iShapesCount2
                                objSlotShape = objTempShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(j)
                                If objSlotShape.suppressed = False Then
                                    iSlotCounter = iSlotCounter + 1
                                    ' Only the first unsuppressed child writes the header and
                                    ' profile, so they stand for the whole series. Later children
                                    ' are only counted.
                                    If iSlotCounter = 1 Then

                                        Dim objExtrudeSweep As Object, objExtrudeProfile As Object
                                        objSlotShape.GetNormal(dNormX, dNormY, dNormZ)
                                        cOrigin.SetPosition(dNormX, dNormY, dNormZ)
                                        ' The sizebox transform is applied first, then the export
                                        ' matrix, the same order used for start points.
                                        cOrigin = cMultiSlotTransform.MultiplyByVector(cOrigin)
                                        cOrigin = m_cMtrx.MultiplyByVector(cOrigin)

                                        objExtrudeSweep = objSlotShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
                                        dSlotDistUp = objExtrudeSweep.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value
                                        cStreamWriter.WriteLine("#IShape Name :|" & objTempShape.name)
                                        cStreamWriter.Write("DefMultiFresata|")
                                        ' FormatNumber forces a leading zero and turns off
                                        ' parentheses and grouping, then commas become dots, so
                                        ' the separator is a dot under any culture. For example,
                                        ' -0.5 at precision 4 gives "-0,5000" in a comma culture
                                        ' and is written as "-0.5000". Grouping must stay off, or
                                        ' thousands separators would be turned into dots too.
                                        cStreamWriter.Write(FormatNumber(cNormalPt.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cNormalPt.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cNormalPt.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cOrigin.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cOrigin.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cOrigin.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        ' The tool number is written as a plain integer without
                                        ' formatting.
                                        cStreamWriter.Write(i_MultiSlotNTool & "|")
                                        cStreamWriter.Write(FormatNumber(dMultiSlotCurPass, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(dMultiSlotMaxDepth, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(dMultiSlotMaxPass, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        ' The last field has no trailing pipe, unlike the fields
                                        ' before it.
                                        cStreamWriter.Write(FormatNumber(dSlotDistUp, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                                        cStreamWriter.WriteLine()
                                        cStreamWriter.WriteLine("[Profilo]")
                                        objExtrudeProfile = objSlotShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile
                                        ' The profile comes from the first unsuppressed slot only
                                        ' and sits between the [Profilo] and #[EndProfilo]
                                        ' markers.
                                        ExportProfile(objSlotShape, objExtrudeProfile, cStreamWriter, True)
                                        cStreamWriter.WriteLine("#[EndProfilo]")
                                    End If
                                End If
                            Next j
                            ' Zero means no header was written either, so the shape leaves no
                            ' trace in the file.
                            If iSlotCounter <> 0 Then
                                cStreamWriter.WriteLine("NSerieFresate|" & iSlotCounter)
                                ' Reset so the second pass numbers slots 1..n in the same order
                                ' used for the count.
                                iSlotCounter = 0
                                Dim iShapesCount1 As Integer = objTempShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                                Dim r As Integer
                                ' Uses the same suppression test as the first pass, so the number
                                ' of Fresata blocks always equals the NSerieFresate value.
                                For r = 1 To iShapesCount1
                                    objSlotShape = objTempShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(r)
                                    If objSlotShape.suppressed = False Then
                                        iSlotCounter = iSlotCounter + 1
                                        cStreamWriter.Write("Fresata_" & iSlotCounter & "|")
                                        'CALCOLO start
                                        'distance x e y dovranno essere tra gli assi globali e ruotati, in coordinate dell'oggetto principale
                                        Dim cInnerMultislot As ICShape
                                        Dim dStartX As Double, dStartY As Double, dStartZ As Double
                                        Dim cInnerMultislotMtrx As ICMatrix4d
                                        Dim cStartPt As ICVector4d

                                        cInnerMultislot = New ICShape
                                        cInnerMultislot.Shape = objSlotShape
                                        ' Each slot's own position is combined with the multi-slot
                                        ' transform. The translation of the result is the slot's
                                        ' start point in the parent frame.
                                        cInnerMultislotMtrx = cInnerMultislot.PositionTransform
                                        ' Uses a tighter tolerance than the sizebox transform.
                                        cInnerMultislotMtrx.Epsilon = 0.00001
                                        cInnerMultislotMtrx.MultiplySelfByMatrix(cMultiSlotTransform)
                                        ' For example, a translation of (10,0,0) with an identity
                                        ' m_cMtrx and an origin of (2,0,0) is written as
                                        ' PStart|8.000|0.000|0.000 at precision 3.
                                        cInnerMultislotMtrx.GetTranslation(dStartX, dStartY, dStartZ)
                                        cStartPt = New ICVector4d
                                        cStartPt.SetPosition(dStartX, dStartY, dStartZ)
                                        cStartPt = m_cMtrx.MultiplyByVector(cStartPt)
                                        ' Makes the start point relative to the shared origin
                                        ' rather than absolute.
                                        cStartPt.SubtractVector(cOriginPt)
                                        cStreamWriter.WriteLine("[Percorso_" & iSlotCounter & "]")
                                        cStreamWriter.Write("PStart|")
                                        ' Start points use m_iPrecision, while the header values
                                        ' use m_iNormalPrecision.
                                        cStreamWriter.Write(FormatNumber(cStartPt.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cStartPt.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cStartPt.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                                        cStreamWriter.WriteLine()
                                    End If
                                Next r
                                ' Closes the block opened by DefMultiFresata. It is written only
                                ' when at least one slot exists.
                                cStreamWriter.WriteLine("#End_DefMultiFresata")
                            End If
                        End If
                    End If
                End If
            Next i
            ' Returns True even when the part has no multi-slots and nothing was written.
            Return True
        Catch exc As Exception
            ' The message names the export INI file being processed so the failing job can be
            ' identified.
            MessageBox.Show("Error " & exc.ToString() & vbCrLf & vbCrLf & "In ElriNia.ExportMultiSlot" & vbCrLf & "Elaborating " & m_strExportINIFile, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

End Class
