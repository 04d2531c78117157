' Writes the subtractive extruded features of the part's history to a pipe-delimited text export,
' one numbered hole record per feature. ExportGenericHoles walks the history shapes, filters them
' and passes each qualifying extrude to ExportExtrudeHShape along with a shared counter. That
' method maps the shape and profile normals into the export frame through m_cMtrx, writes the
' record lines and hands the profile to ExportProfile. Each shape it records is also appended to
' m_objHIShapeSupp, which grows across calls and is not cleared here. Errors are shown in a
' message box and turned into a False result rather than rethrown.
Imports GARDENIAPannello.ICAO.Utils
Imports System.IO

Imports System.Runtime.InteropServices
Imports IronCAD.IronCADAutomation
Imports System.Math
Imports ICSurface = DordaTra.IronCADSurfaceInfo
Imports ICAOLibrary = DordaTra

Partial Public Class ExportQGeometry

#Region "Member Variables"
    '---------------------------------------------------------------
    ' MEMBER VARIABLES
    '---------------------------------------------------------------

    Private m_objHIShapeSupp As Object()

#End Region
    ''' <summary>
    ''' Writes one hole record for an extruded shape and returns True; it returns False for the
    ''' floating feature or on any error. iCount is ByRef, so the caller's numbering advances by one
    ''' per recorded shape, while a floating shape leaves it unchanged.
    ''' </summary>
    Private Function ExportExtrudeHShape(ByVal objIShape As Object,
                                         ByVal cStreamWriter As StreamWriter,
                                         ByRef iCount As Integer) As Boolean
        Dim dExtrudeVar As Double
        Dim dSketchX As Double
        Dim dSketchY As Double
        Dim dSketchZ As Double
        Dim iProfile As Integer
        Dim dHoleDepth As Double
        Dim cOrigin As ICAOCommon.ICVector4d
        Dim bText3D As Boolean = False

        ' A shape counts as 3D text only when its first variable component carries the name
        ' "Text3D"; a shape with no variable component keeps bText3D False.
        If objIShape.Components(ICAOLibrary.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVariable = objIShape.Components(ICAOLibrary.EyeShapeComponentTypes.triVariable).Item(1)
            If objVariable.Variable(ICAOLibrary.EyeVariableComponentVariables.triName, 1).value = "Text3D" Then
                bText3D = True
            End If
        End If
        ' The floating feature is skipped entirely: it is not recorded, counted or written.
        If objIShape.name = FLOATING_FEATURE_NAME Then
            ExportExtrudeHShape = False
        Else
            Try
                Dim iLen As Integer = 0
                ' On the first call the array is Nothing, so iLen is 0 and Array.Resize creates a
                ' one-element array; each later call grows it by one and stores the shape in the
                ' new last slot.
                If m_objHIShapeSupp IsNot Nothing Then iLen = m_objHIShapeSupp.Length
                Array.Resize(m_objHIShapeSupp, iLen + 1)
                m_objHIShapeSupp(iLen) = objIShape

                cOrigin = m_cOriginPt

                ' Incremented before any output, so the first shape's keys end in 1, e.g.
                ' TipoForo_1 and Foro_1.
                iCount += 1
                '---------- VALUTA CAMBI DI LOCAL COORDINATE SYSTEM ----------
                objIShape.GetNormal(dSketchX, dSketchY, dSketchZ)
                Dim cVect As New ICAOCommon.ICVector4d
                cVect.SetPosition(dSketchX, dSketchY, dSketchZ)
                ' The shape normal goes only through m_cMtrx, while the profile normal below also
                ' passes through the shape's sizebox transform first.
                cVect = m_cMtrx.MultiplyByVector(cVect)
                ' For 3D text the normal is rotated 180 degrees about the Y axis before it is
                ' written.
                If bText3D Then cVect.Rotate(ICAOCommon.EyeMathAxisConstants.eyeYAxis, 180.0#)

                '--------------------------------------------------------------
                dHoleDepth = getHoleDepth(objIShape)
                '-------- get the Name
                Dim strName As String = ""
                ' strName comes from the third name entry of the first variable component and
                ' stays empty when the shape has none.
                If objIShape.Components(ICAOLibrary.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    Dim objVariable = objIShape.Components(ICAOLibrary.EyeShapeComponentTypes.triVariable).Item(1)
                    iProfile = objVariable.Variable(ICAOLibrary.EyeVariableComponentVariables.triNumber, 1).value
                    strName = objVariable.Variable(ICAOLibrary.EyeVariableComponentVariables.triName, 3).Value

                End If
                dExtrudeVar = IsThisShapeACylinder(objIShape)
                dExtrudeVar = 0.0
                iProfile = 0

                '============ ExportProfile ===============
                Dim objProfileN As Object = objIShape.Components(ICAOLibrary.EyeShapeComponentTypes.triProfile).Item(1).Profile
                objProfileN.GetNormal(dSketchX, dSketchY, dSketchZ)
                Dim cVect2 As New ICAOCommon.ICVector4d
                cVect2.SetPosition(dSketchX, dSketchY, dSketchZ)
                Dim cIC As New ICAOCommon.ICShape
                cIC.Shape = objIShape
                ' The order matters: the profile normal is first mapped from sizebox to parent
                ' space and only then into the export frame, the same frame used for the shape
                ' normal.
                Dim cMtrxS = cIC.SizeboxToParentTransform
                cVect2 = cMtrxS.MultiplyByVector(cVect2)
                cVect2 = m_cMtrx.MultiplyByVector(cVect2)
                If dExtrudeVar > 0.0 Then
                    Dim cPntTmp As New ICAOCommon.ICVector4d
                    Utils.GetShapePosition(objIShape, dSketchX, dSketchY, dSketchZ)
                    cPntTmp.SetPosition(dSketchX, dSketchY, dSketchZ)
                    cPntTmp = m_cMtrx.MultiplyByVector(cPntTmp)
                    cPntTmp.SubtractVector(cOrigin)
                    cStreamWriter.WriteLine("#IShape Name :|" & objIShape.name & "|" & strName)
                    cStreamWriter.WriteLine("TipoForo_" & iCount & "|1")
                    cStreamWriter.WriteLine("ProfForo_" & iCount & "|1")
                    cStreamWriter.Write("Foro_" & iCount & "|")
                    cStreamWriter.Write(FormatNumber(cPntTmp.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cPntTmp.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cPntTmp.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(dExtrudeVar, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(dHoleDepth, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(iProfile)
                    cStreamWriter.WriteLine()
                    cStreamWriter.Write("Estrusione|")
                    cStreamWriter.Write(FormatNumber(cVect2.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect2.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect2.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.WriteLine()
                Else
                    ' Record layout: a header with the shape name and variable name, TipoForo (20
                    ' for 3D text, otherwise 1), ProfForo 2, Foro with depth, normal and profile
                    ' number, then Estrusione with the profile normal, followed by the profile
                    ' lines from ExportProfile.
                    cStreamWriter.WriteLine("#IShape Name :|" & objIShape.name & "|" & strName)
                    If bText3D Then
                        cStreamWriter.WriteLine("TipoForo_" & iCount & "|20")
                    Else
                        cStreamWriter.WriteLine("TipoForo_" & iCount & "|1")
                    End If

                    cStreamWriter.WriteLine("ProfForo_" & iCount & "|2")
                    cStreamWriter.Write("Foro_" & iCount & "|")
                    ' FormatNumber is called with a leading digit, no parentheses and no grouping,
                    ' so the Replace only touches the decimal separator. For example, a depth of
                    ' 12.5 with m_iPrecision 3 gives "12,500" on a comma-decimal locale and
                    ' becomes "12.500", the same as on other locales.
                    cStreamWriter.Write(FormatNumber(dHoleDepth, m_iPrecision, TriState.True, TriState.False, TriState.False).ToString.Replace(",", ".") & "|")
                    ' Normals use m_iNormalPrecision rather than m_iPrecision, so direction
                    ' components can carry a different number of decimals from lengths.
                    cStreamWriter.Write(FormatNumber(cVect.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(iProfile)
                    cStreamWriter.WriteLine()
                    cStreamWriter.Write("Estrusione|")
                    cStreamWriter.Write(FormatNumber(cVect2.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect2.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    cStreamWriter.Write(FormatNumber(cVect2.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                    ' Every field, including the last, is followed by a pipe before the line ends.
                    cStreamWriter.WriteLine()
                    'Export the Profile
                    ExportProfile(objIShape, objProfileN, cStreamWriter, False)

                End If
                ExportExtrudeHShape = True
            Catch ex As System.Exception
                ' On failure, any lines already written for this shape stay in the stream, and the
                ' shape stays in m_objHIShapeSupp with iCount already advanced.
                MessageBox.Show("Error " & ex.ToString & _
                                vbCrLf & vbCrLf & _
                                 "In ElriNia.ExportExtrudeHShape" & vbCrLf & _
                                "Elaborating " & m_strExportINIFile, _
                                "Contoso Design", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ExportExtrudeHShape = False
            End Try
        End If
    End Function
    'Export the details of Generic holes
    Private Function ExportGenericHoles(ByVal cStreamWriter As StreamWriter) As Boolean
        ' An exception raised in the loop itself ends the whole scan, so later shapes are not
        ' exported and False is returned.
        Try
            Dim iII As Integer
            ' Passed by reference to ExportExtrudeHShape, so records are numbered consecutively
            ' from 1 across the part; it restarts at 0 on each call.
            Dim iCount As Integer = 0
            Dim objIShapeSupp As Object
            ' The loop starts at index 2, so the first shape in the history is never examined.
            For iII = 2 To m_objTShapePart.InstanceShape.Components(ICAOLibrary.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                objIShapeSupp = m_objTShapePart.InstanceShape.Components(ICAOLibrary.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iII)
                Debug.Print(objIShapeSupp.name)
                ' Only extrude and turn shapes are considered.
                If objIShapeSupp.Type = ICAOLibrary.EyeShapeTypes.triExtrudeShape Or objIShapeSupp.Type = ICAOLibrary.EyeShapeTypes.triTurnShape Then
                    ' A shape without a variable component qualifies only if its first sweep
                    ' component is a subtract operation, while a shape with a variable component
                    ' qualifies whatever its operation type.
                    If objIShapeSupp.Components(ICAOLibrary.EyeShapeComponentTypes.triVariable).Count = 0 Then
                        If objIShapeSupp.Components(ICAOLibrary.EyeShapeComponentTypes.triSweep).Count > 0 Then
                            Dim objSweep = objIShapeSupp.Components(ICAOLibrary.EyeShapeComponentTypes.triSweep).Item(1)
                            If objSweep.Variable(ICAOLibrary.EyeSolidComponentVariables.triOperationType).value =
                               ICAOLibrary.EyeShapeOperationTypes.triSubtract Then
                                Select Case objIShapeSupp.Type
                                    Case ICAOLibrary.EyeShapeTypes.triExtrudeShape
                                        ' The Boolean result is ignored, so a floating or failed
                                        ' shape does not stop the loop.
                                        ExportExtrudeHShape(objIShapeSupp, cStreamWriter, iCount)
                                    Case ICAOLibrary.EyeShapeTypes.triTurnShape
                                End Select
                            End If
                        End If
                    Else
                        Select Case objIShapeSupp.Type
                            Case ICAOLibrary.EyeShapeTypes.triExtrudeShape
                                ExportExtrudeHShape(objIShapeSupp, cStreamWriter, iCount)
                            Case ICAOLibrary.EyeShapeTypes.triTurnShape
                        End Select
                    End If

                End If
            Next
            ' Returns True even when single shapes failed, because ExportExtrudeHShape catches
            ' their errors itself.
            Return True
        Catch ex As System.Exception
            MessageBox.Show("Error " & ex.ToString &
                            vbCrLf & vbCrLf &
                            "In ElriNia.ExportGenericHoles" & vbCrLf &
                             "Elaborating " & m_strExportINIFile,
                            "Contoso Design", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
End Class
