' Writes multi-hole machining data to a pipe-delimited text stream. ExportMultiHoles walks the
' history shapes of m_objTShapePart and keeps those whose first variable component carries both
' expected name entries. For each one it writes a header block with the hole definition and
' normal, then one "Serie_" line per hole series with its start and end points. Points and normals
' are transformed by m_cMtrx, and points are made relative to m_cOriginPt, so those fields and
' both precision fields must be set before the call. The caller owns the writer; the function
' returns True after every shape is processed and False after showing an error.
Imports System.IO
Imports System.Windows.Forms
Imports ICAOCommon
Imports DordaTra

Partial Public Class ExportToQCAM

#Region "Att. locali"

#End Region

#Region "m_ExportMultiHoles"

    Private Function ExportMultiHoles(cStreamWriter As StreamWriter) As Boolean
        Dim iNrHoleX As Integer
        Dim iNrHoleY As Integer
        Dim iHoleNr As Integer
        Dim iTHoleNr As Integer

        Dim LTHoleObj, LMHoleObj, LTHoleVariableComp As Object

        Dim LOrgPt As ICVector4d = m_cOriginPt

        Dim iTotShapes As Integer
        Dim ret As Object
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim NormX As Double
        Dim NormY As Double
        Dim NormZ As Double
        Dim LInter As Double
        Dim LAtHeight As Double
        Dim LHolesRect As Integer
        Dim LPitch As Integer
        Dim LHolesSx As Double
        Dim LHolesSerie As Double
        Dim LAddDiam As Double
        Dim LAddHoles As Double
        Dim LAddDepth As Double

        Try

            'ID Posizionamento Lavorazione
            iTotShapes = m_objTShapePart.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

            ' Iteration starts at index 2 of the 1-based collection, so the first history shape is
            ' never examined.
            For iTHoleNr = 2 To iTotShapes

                ret = m_objTShapePart.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iTHoleNr)

                'Recupero Componente
                LTHoleObj = ret

                ' Shapes without a variable component are skipped silently and produce no output.
                If LTHoleObj.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

                    'Recupero Componente Lavorazione
                    LTHoleVariableComp = LTHoleObj.Components(EyeShapeComponentTypes.triVariable).Item(1)
                    ' Both name entries must match; a shape carrying any other variable component
                    ' writes nothing.
                    If LTHoleVariableComp.Variable(EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" And LTHoleVariableComp.Variable(EyeVariableComponentVariables.triName, 1).value = "MHoleComponent" Then
                        Dim LDiam, LDepth As Double
                        'Recupero il Codice Lavorazione
                        iHoleNr = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 1).value

                        ' LHolesSerie and LHolesSx are the inner and outer loop counts below, so
                        ' their product is both the NSerieFori value and the number of Serie lines
                        ' written for whole-number values.
                        LHolesSerie = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 11).value
                        LHolesSx = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 17).value

                        LHolesRect = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 28).value
                        ' When number entry 19 is non-zero, holes per series come from entry 30
                        ' instead of 28. A count of zero or less skips the shape before anything
                        ' is written, so no partial header appears.
                        If LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 19).value Then LHolesRect = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 30).value
                        If LHolesRect <= 0 Then
                            Continue For
                        End If

                        LPitch = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 20).value
                        LInter = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 21).value
                        LAtHeight = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 22).value


                        LAddDiam = 0 : LAddHoles = 0 : LAddDepth = 0
                        ' LPitch decides which extra values are read, and the rest stay 0. For
                        ' example, 0 reads none, 1 reads diameter and holes, 2 reads diameter and
                        ' depth, and 3 reads all three.
                        If LPitch <> 0 Then
                            LAddDiam = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 23).value
                            If LPitch = 1 Or LPitch = 3 Then LAddHoles = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 24).value
                            If LPitch >= 2 Then LAddDepth = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 25).value
                        End If
                        LDiam = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 26).value
                        LDepth = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 27).value
                        ' The same entry 19 flag also replaces the depth with entry 8; the flag is
                        ' read three times in this block.
                        If LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 19).value Then
                            LDepth = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 8).value
                        End If

                        LTHoleObj.GetNormal(NormX, NormY, NormZ)
                        Dim LNormal As ICVector4d = New ICVector4d
                        LNormal.SetPosition(NormX, NormY, NormZ)
                        ' The normal is only rotated into the export frame by m_cMtrx; unlike the
                        ' points, the origin is not subtracted from it.
                        LNormal = m_cMtrx.MultiplyByVector(LNormal)

                        Dim LCounter As Boolean = LTHoleVariableComp.Variable(EyeVariableComponentVariables.triNumber, 19).value
                        ' When the entry 19 flag is set or the series count is zero, one series
                        ' per X step is used, so NSerieFori equals LHolesSx.
                        If LHolesSerie = 0 Or LCounter Then LHolesSerie = 1
                        cStreamWriter.WriteLine("#IShape Name :|" & LTHoleObj.name)
                        cStreamWriter.WriteLine("NSerieFori|" & LHolesSerie * LHolesSx)
                        Dim LType As Integer
                        LType = LPitch
                        cStreamWriter.Write("DefForo|" & LType & "|")
                        ' FormatNumber keeps the leading zero and uses no parentheses or digit
                        ' grouping. Replacing the comma makes the decimal separator a point under
                        ' any culture, for example "12,5" becomes "12.5".
                        cStreamWriter.Write(FormatNumber(LInter, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LAtHeight, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LAddDiam, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LAddHoles, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LAddDepth, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LDiam, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LNormal.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LNormal.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(LNormal.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")

                        ' The hole code read from entry 1 closes the DefForo line. iHoleNr is then
                        ' reused as the series counter from 127 on.
                        cStreamWriter.Write(iHoleNr)

                        cStreamWriter.WriteLine()

                        'Get the part transform in the parent cs
                        Dim shParentPosTransform As New ICShape
                        shParentPosTransform.Shape = LTHoleObj

                        'get transformation matrix
                        Dim MatrixTransform As ICMatrix4d
                        ' This parent transform of the hole object is combined with each sub-shape
                        ' below. The translation read here is overwritten inside the loop before
                        ' it is used.
                        MatrixTransform = shParentPosTransform.SizeboxToParentTransform
                        MatrixTransform.GetTranslation(X, Y, Z)
                        Dim shPTransform As ICMatrix4d
                        Dim PT_1 As New ICVector4d
                        Dim PT_2 As New ICVector4d
                        iHoleNr = 1
                        Dim iFirstHole, iLastHole As Integer
                        For iNrHoleX = 1 To LHolesSx
                            For iNrHoleY = 1 To LHolesSerie
                                'Origine
                                iFirstHole = (iHoleNr - 1) * LHolesRect + 1
                                iLastHole = iFirstHole + LHolesRect - 1
                                'Recupero Componente
                                ret = LTHoleObj.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iFirstHole)
                                LMHoleObj = ret

                                shParentPosTransform.Shape = LMHoleObj
                                shPTransform = shParentPosTransform.PositionTransform
                                shPTransform.GetTranslation(X, Y, Z)
                                ' The sub-shape's position transform is multiplied by the parent
                                ' transform, and the translation read after that is the point. The
                                ' read just before it is overwritten.
                                shPTransform.MultiplySelfByMatrix(MatrixTransform)
                                shPTransform.GetTranslation(X, Y, Z)
                                PT_1.SetPosition(X, Y, Z)
                                PT_1 = m_cMtrx.MultiplyByVector(PT_1)
                                ' The first hole of the block goes through m_cMtrx and then has
                                ' the origin subtracted, exactly as PT_2 does for the last hole.
                                PT_1.SubtractVector(LOrgPt)

                                'Punto iniziale e terminale
                                ret = LTHoleObj.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iLastHole)
                                LMHoleObj = ret

                                shParentPosTransform.Shape = LMHoleObj
                                shPTransform = shParentPosTransform.PositionTransform
                                shPTransform.GetTranslation(X, Y, Z)
                                shPTransform.MultiplySelfByMatrix(MatrixTransform)
                                shPTransform.GetTranslation(X, Y, Z)

                                PT_2.SetPosition(X, Y, Z)
                                PT_2 = m_cMtrx.MultiplyByVector(PT_2)
                                PT_2.SubtractVector(LOrgPt)

                                ' Each Serie line holds the series index, start XYZ, end XYZ,
                                ' holes per series and depth. Depth is last and has no trailing
                                ' pipe.
                                cStreamWriter.Write("Serie_" & iHoleNr & "|")
                                cStreamWriter.Write(FormatNumber(PT_1.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(PT_1.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(PT_1.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(PT_2.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(PT_2.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(PT_2.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(LHolesRect & "|")
                                cStreamWriter.Write(FormatNumber(LDepth, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))

                                cStreamWriter.WriteLine()

                                iHoleNr += 1
                            Next
                        Next

                    End If

                End If

            Next

            ' True is returned only after every history shape has been processed.
            Return True

        Catch LException As Exception
            ' Any exception, including an out-of-range Item, ends the whole export. Lines already
            ' written stay in the writer for the caller to handle.
            MessageBox.Show("Error " & LException.ToString & vbCrLf & vbCrLf & _
                            "In ElriNia.ExportMultiHoles" & vbCrLf & _
                            "Elaborating " & m_strExportINIFile, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
#End Region

End Class
