' Writes multi-slot milling definitions to a pipe-separated text export, one block for each
' qualifying child shape of the part's history. It scans the history shapes and keeps those whose
' first variable component is named "JalsarioEng" and "MSlotComponent", reading that component's
' numeric parameters by index. When UGap is positive, the first unsuppressed profile shape
' supplies a header with a transformed normal, the profile orientation, the slot count, elevation,
' origin and thickness, followed by its profile through ExportProfile. A start point is then
' written for each unsuppressed profile shape. It relies on the class fields m_objTShapePart,
' m_cMtrx, m_cOriginPt and the precision settings.
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports ICADCOMInterop
Imports ICADCOMBaseInterop
Imports DordaTra
Imports CIW.JalsarioMain
Imports CIW.SollaTra
Imports CIW.GARDENIADrill
Imports CIW.CydeZo
Imports CIW.GARDENIAPannello
Imports ICAOCommon
Imports System.Runtime.InteropServices.Marshal

Partial Public Class ExportToQCAM

#Region "Export Multi slot"
    ' ---------------------------------------------------
    ' Nome: ExportMultiSlot
    ' Compito: Esporta una fresata con singola testa multipla
    ' ---------------------------------------------------
    Private Function ExportMultiSlot(ByVal cStreamWriter As IO.StreamWriter) As Boolean
        ' Any exception from the shape calls ends the whole export with a message and False, and
        ' lines already written stay in the stream.
        Try
            Dim iCount As Integer
            Dim vtItem As Object
            Dim objTriVariable As Object

            ' The new vector is replaced at once by m_cOriginPt, which is later used as the offset
            ' subtracted from every start point.
            Dim cOriginPt As New ICVector4d
            cOriginPt = m_cOriginPt

            ' Scanning starts at index 2, so the first history shape is never examined, and with
            ' fewer than two shapes nothing is written and the function returns True.
            For iCount = 2 To m_objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                vtItem = m_objTShapePart.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iCount)
                ' Shapes without a variable component are skipped, and only the first variable
                ' component is checked for the name tags.
                If vtItem.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    objTriVariable = vtItem.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                    'Keep cycling on the shapes in the component...
                    'If Here Is tridexter component I'm looking for
                    If objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" _
                        And objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).value = "MSlotComponent" Then
                        'Read parameters
                        Dim glbNumSlot As Integer = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).value
                        ' UGap controls the output: zero or a negative value skips this shape with
                        ' nothing written.
                        Dim UGap As Integer = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).value
                        Dim glbReverse As Integer = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).value
                        Dim glbDiam As Double = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).value
                        Dim gblVtX As Double = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).value
                        Dim gblVtY As Double = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).value
                        Dim gblVtElev As Double = objTriVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).value
                        ' This counts unsuppressed profiles in the first pass, and is then reset
                        ' and reused as the running index in the second pass.
                        Dim glbFlgAtt As Integer = 0
                        If UGap > 0 Then
                            Dim m_Shape As New ICShape
                            m_Shape.Shape = vtItem
                            ' The slot shape's sizebox transform carries profile coordinates into
                            ' its parent, and every normal and point below goes through it.
                            Dim cMtrxSizeBox As ICMatrix4d = m_Shape.SizeboxToParentTransform
                            cMtrxSizeBox.Epsilon = 0.0001
                            'Get profile shapes
                            Dim objProfCrv As Object = Nothing
                            Dim idxProfCrv As Integer

                            'Export the profile
                            'Export only the first profile shape
                            For idxProfCrv = 1 To vtItem.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                                objProfCrv = vtItem.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(idxProfCrv)
                                ' Suppressed shapes are excluded here and in the second pass, so
                                ' the count and the numbering always agree.
                                If objProfCrv.suppressed = False Then     'Only the first profile is exported
                                    glbFlgAtt = glbFlgAtt + 1
                                    ' Only the first unsuppressed profile writes the header, but
                                    ' the counter keeps rising, so it ends as the total number of
                                    ' unsuppressed profiles.
                                    If glbFlgAtt = 1 Then
                                        'Calculate Normal Direction
                                        Dim cTmpTrans As ICShape = New ICShape
                                        cTmpTrans.Shape = objProfCrv
                                        Dim cMtrxTrans As ICMatrix4d = cTmpTrans.SizeboxToParentTransform
                                        Dim cPtNrm As New ICVector4d
                                        ' The unit Y axis is taken through the profile transform,
                                        ' then the sizebox, then m_cMtrx. For example, with all
                                        ' three as identity the written normal is 0|1|0.
                                        cPtNrm.SetPosition(0, 1, 0)
                                        cPtNrm = cMtrxTrans.MultiplyByVector(cPtNrm)
                                        cPtNrm = cMtrxSizeBox.MultiplyByVector(cPtNrm)
                                        cPtNrm = m_cMtrx.MultiplyByVector(cPtNrm)

                                        Dim cPtX As New ICVector4d
                                        Dim dX As Double, dY As Double, dZ As Double
                                        ' The orientation starts from the curve's own normal and
                                        ' is transformed only by the sizebox and m_cMtrx, not by
                                        ' the profile's transform.
                                        objProfCrv.GetNormal(dX, dY, dZ)
                                        cPtX.SetPosition(dX, dY, dZ)
                                        cPtX = cMtrxSizeBox.MultiplyByVector(cPtX)
                                        cPtX = m_cMtrx.MultiplyByVector(cPtX)

                                        Dim objTriSweep As Object = objProfCrv.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                                        ' Milling thickness is the upward extrusion distance of
                                        ' this first profile's sweep.
                                        Dim dMsTickness As Double = objTriSweep.Variable(DordaTra.EyeSolidComponentVariables.triExtrudeDistUp).Value
                                        ' MsSpoke Component 
                                        cStreamWriter.WriteLine("#IShape Name :|" & vtItem.name)
                                        ' The header fields follow this order: normal XYZ,
                                        ' orientation XYZ, slot count, elevation, origin X and Y,
                                        ' thickness.
                                        cStreamWriter.Write("DefMultiFresata|")

                                        'Points
                                        cStreamWriter.Write(FormatNumber(cPtNrm.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cPtNrm.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cPtNrm.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        'Profielo orientation
                                        cStreamWriter.Write(FormatNumber(cPtX.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cPtX.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cPtX.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")

                                        'Attrezzo N  qui analogo a UGap
                                        cStreamWriter.Write(glbNumSlot & "|")
                                        cStreamWriter.Write(FormatNumber(gblVtElev, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")

                                        'TestOrigine
                                        cStreamWriter.Write(FormatNumber(gblVtX, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(gblVtY, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")

                                        'Spessore Fresatura
                                        cStreamWriter.Write(FormatNumber(dMsTickness, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                                        cStreamWriter.WriteLine()
                                        cStreamWriter.WriteLine("[Profilo]")
                                        Dim cProfile As Object
                                        cProfile = objProfCrv.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                                        ' The profile content sits between the "[Profilo]" and
                                        ' "#[EndProfilo]" markers written around this call.
                                        ExportProfile(objProfCrv, cProfile, cStreamWriter, True)
                                        cStreamWriter.WriteLine("#[EndProfilo]")

                                    End If
                                End If

                            Next

                            ' The integer is tested as a Boolean, so a zero count means no header
                            ' was written and this whole series is left out.
                            If glbFlgAtt Then
                                ' The count comes before the series, and the reset lets the second
                                ' pass number entries Fresata_1 to Fresata_N to match it.
                                cStreamWriter.WriteLine("NSerieFresate|" & glbFlgAtt)
                                glbFlgAtt = 0
                                For idxProfCrv = 1 To vtItem.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                                    objProfCrv = vtItem.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(idxProfCrv)
                                    If objProfCrv.suppressed = False Then
                                        glbFlgAtt = glbFlgAtt + 1
                                        cStreamWriter.Write("Fresata_" & glbFlgAtt & "|")
                                        Dim cCrvShape As New ICShape
                                        cCrvShape.Shape = objProfCrv
                                        ' The profile's position transform is combined with the
                                        ' slot sizebox, and its translation gives the profile
                                        ' origin in the parent frame.
                                        Dim cMtrxCrvPos As ICMatrix4d = cCrvShape.PositionTransform
                                        cMtrxCrvPos.Epsilon = 0.00001
                                        cMtrxCrvPos.MultiplySelfByMatrix(cMtrxSizeBox)
                                        Dim dx, dy, dz As Double
                                        cMtrxCrvPos.GetTranslation(dx, dy, dz)

                                        Dim cOrigin As New ICVector4d
                                        cOrigin.SetPosition(dx, dy, dz)
                                        ' The origin is moved into export space and made relative
                                        ' to the part origin. For example, a transformed point of
                                        ' (110,20,5) with an origin of (100,0,0) gives PStart
                                        ' 10|20|5.
                                        cOrigin = m_cMtrx.MultiplyByVector(cOrigin)
                                        cOrigin.SubtractVector(cOriginPt)

                                        cStreamWriter.WriteLine("[Percorso_" & glbFlgAtt & "]")
                                        cStreamWriter.Write("PStart" & "|")
                                        'Points
                                        cStreamWriter.Write(FormatNumber(cOrigin.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cOrigin.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                        cStreamWriter.Write(FormatNumber(cOrigin.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                                        cStreamWriter.WriteLine()
                                    End If
                                Next
                                ' This closes the block, and it is written only when the header
                                ' and series were written.
                                cStreamWriter.WriteLine("#End_DefMultiFresata")
                            End If
                        End If
                    End If
                End If
            Next

            ' True is also returned when no shape matched and nothing was written.
            ExportMultiSlot = True
        Catch ex As Exception
            ' The message shows the full exception text and the INI file being processed, and the
            ' caller gets False.
            MessageBox.Show("Error " & ex.ToString() & vbCrLf & vbCrLf & "In ElriNia.ExportMultiSlot" & vbCrLf & "Elaborating " & m_strExportINIFile, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExportMultiSlot = False
        End Try
    End Function
#End Region

End Class
