' ExportGenericHoles joins ExportToQCAM from 008_BelneLio/src/ExportQGeometry.ExtrudeHoles.vb (the older copy
' of this exporter, which stays out of the build): it is the caller of ExportExtrudeHShape.
Imports System.IO
Imports System.Windows.Forms
Imports ICAOLibrary = DordaTra

Partial Public Class ExportToQCAM

    'Export the details of Generic holes
    Private Function ExportGenericHoles(ByVal cStreamWriter As StreamWriter) As Boolean
        Try
            Dim iII As Integer
            Dim iCount As Integer = 0
            Dim objIShapeSupp As Object
            ' Walks the shapes of the first history component from the second onward, so the first
            ' shape is never examined; with fewer than two shapes the loop does nothing and the
            ' function still returns True.
            For iII = 2 To m_objTShapePart.InstanceShape.Components(ICAOLibrary.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                objIShapeSupp = m_objTShapePart.InstanceShape.Components(ICAOLibrary.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iII)
                Debug.Print(objIShapeSupp.name)
                If objIShapeSupp.Type = ICAOLibrary.EyeShapeTypes.triExtrudeShape Or objIShapeSupp.Type = ICAOLibrary.EyeShapeTypes.triTurnShape Then
                    ' A shape with no variable component is written only when its sweep subtracts
                    ' material; a shape that has variables skips this check and is written
                    ' whatever its operation.
                    If objIShapeSupp.Components(ICAOLibrary.EyeShapeComponentTypes.triVariable).Count = 0 Then
                        ' Without a sweep component, a shape that has no variables is passed over
                        ' silently.
                        If objIShapeSupp.Components(ICAOLibrary.EyeShapeComponentTypes.triSweep).Count > 0 Then
                            Dim objSweep = objIShapeSupp.Components(ICAOLibrary.EyeShapeComponentTypes.triSweep).Item(1)
                            If objSweep.Variable(ICAOLibrary.EyeSolidComponentVariables.triOperationType).value =
                               ICAOLibrary.EyeShapeOperationTypes.triSubtract Then
                                Select Case objIShapeSupp.Type
                                    Case ICAOLibrary.EyeShapeTypes.triExtrudeShape
                                        ExportExtrudeHShape(objIShapeSupp, cStreamWriter, iCount)
                                    ' Turn shapes pass every filter but write nothing.
                                    Case ICAOLibrary.EyeShapeTypes.triTurnShape
                                End Select
                            End If
                        End If
                    Else
                        ' Same dispatch as the subtract branch above: only extrude shapes reach
                        ' the writer.
                        Select Case objIShapeSupp.Type
                            Case ICAOLibrary.EyeShapeTypes.triExtrudeShape
                                ExportExtrudeHShape(objIShapeSupp, cStreamWriter, iCount)
                            Case ICAOLibrary.EyeShapeTypes.triTurnShape
                        End Select
                    End If

                End If
            Next
            Return True
        Catch ex As System.Exception
            ' Any exception from the shape queries or the writer stops the walk and is shown with
            ' the INI file being processed. The function then returns False, so shapes after the
            ' failing one are not exported.
            MessageBox.Show("Error " & ex.ToString &
                            vbCrLf & vbCrLf &
                            "In ElriNia.ExportGenericHoles" & vbCrLf &
                             "Elaborating " & m_strExportINIFile,
                            "Contoso Design", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
End Class
