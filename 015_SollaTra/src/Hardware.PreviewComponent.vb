' Places a temporary preview marker for a hardware component in the first group of the assembly,
' and filters assembly shapes by the configuration index stored in their variable component.
' placePreviewComponent first empties the group unless its first shape is already a preview
' marker. It then reuses, creates or copies the marker, positions it, and orients it from the
' configuration rotation plus extra turns for curved-edge placement. GetShapeConfigIndex supplies
' the index that both filter functions compare, and shapes without a hardware variable count as 0.
Option Explicit On
Option Infer Off

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices

Imports System.Data.OleDb

Imports GARDENIAPannello

Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTabControl

Imports GARDENIASafeLib

Imports GARDENIADrill

Imports Infragistics.Documents.Excel
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports DordaTra
Imports interop.ValvaVik
Imports System.Windows.Forms.KeysConverter
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Hardware

    '------------------- Calcola l'elemento Variabile ---------------
    Private Sub placePreviewComponent(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, _
                              ByVal iNumElm As Integer, ByVal cHWConf As HWConfiguration, ByVal dAngle As Double)
        'Sub che traccia il componente variabile

        Dim obj As Object
        Dim Idx As Integer
        Dim NumCmp As Integer
        obj = Nothing

        ' Test 25/09/2020 ---- inizio
        'prevoio cancello tutti gli altri elementi
        If m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Count > 0 Then
            ' Only the first shape is inspected: when it already carries the preview name the
            ' group is kept, so the marker can be reused below.
            obj = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes(1)
            If obj.Name <> "TMPPreview-Element" Then
                With m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
                    With .Shapes
                        NumCmp = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Count
                        ' Walks from the last index down so each removal leaves lower positions
                        ' unchanged, and index 0 is skipped, so every shape from Count down to 1
                        ' is removed.
                        For Idx = NumCmp To 0 Step -1
                            If Idx > 0 Then
                                .remove(.Item(Idx))
                            End If
                        Next
                    End With
                End With

            End If
        End If
        ' Test 25/09/2020 ---- Fine

        If iNumElm <= m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Count Then
            'prendo il riferimento viste che è già stato aggiunto
            obj = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Item(iNumElm)

        Else

            'aggiungo un rettangolo con tre lati
            If m_cIZAssElements.GetChildrenCount = 0 Then
                ' With no children a new magenta arrow is built from m_dblLArrow / 4 and
                ' m_dblLArrow (40 gives 10 and 40); otherwise the group's first shape is copied so
                ' the marker matches it.
                obj = Utils.CreatePreviewArrowHWShape(m_objAssElements, m_dblLArrow / 4, m_dblLArrow, RGB(255, 0, 255))
            Else
                'ho gia un elemento vario copio quello
                obj = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Item(1).Copy(0)
            End If

        End If

        '-----------------------------------------------------------------
        If Not obj Is Nothing Then
            ' This name is what the clearing step checks, so a later call keeps this marker
            ' instead of emptying the group.
            obj.Name = "TMPPreview-Element"
            Utils.SetShapePosition(obj, dx, dy, dz)
            ' Zeroing all angles first stops a reused or copied shape's earlier rotation from
            ' adding to the configuration rotation.
            Utils.SetShapeRotation(obj, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0)
            'imposto l'angolo di rotazione della forma
            Utils.SetShapeRotation(obj, cHWConf.RotationX, cHWConf.RotationY, cHWConf.RotationZ, cHWConf.AngleRotation)

            ' Extra turns apply only for a curved edge on selected face 1; dAngle is in degrees,
            ' so 30 becomes about 0.524 radians.
            If m_bPlacementOnEdge Then
                If m_bPlacementOnCurvedEdge Then
                    'caso|elem.variab.
                    If m_iIdxSelectedFace = 1 Then
                        ' Base case: a quarter turn about X, negative when m_iYHWDirectionRot is 1
                        ' and positive otherwise, then -dAngle about Y.
                        If m_iYHWDirectionRot = 1 Then
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, -Math.PI / 2)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -dAngle * (Math.PI / 180))

                        Else ' caso | / elem.variab.
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, Math.PI / 2)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -dAngle * (Math.PI / 180))

                        End If
                        ' Each override below zeroes the rotation first, which discards the
                        ' configuration rotation and keeps only its own turns; clockwise order
                        ' with m_iXDirection -1 gives +90° about X and +dAngle about Y.
                        If m_iYHWDirectionRot = 1 And m_bClockWiseOrder = True And m_iXDirection = -1 Then
                            Utils.SetShapeRotation(obj, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, Math.PI / 2)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, dAngle * (Math.PI / 180))
                        End If
                        ' Counter-clockwise with m_iXDirection 1 keeps -90° about X but flips the
                        ' Y turn to +dAngle.
                        If m_iYHWDirectionRot = 1 And m_bClockWiseOrder = False And m_iXDirection = 1 Then 'ok
                            Utils.SetShapeRotation(obj, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, -Math.PI / 2)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, dAngle * (Math.PI / 180))
                        End If

                        ' Clockwise with m_iXDirection 1 gives +90° about X and -dAngle about Y;
                        ' any other combination keeps the base turns on top of the configuration
                        ' rotation.
                        If m_iYHWDirectionRot = 1 And m_bClockWiseOrder = True And m_iXDirection = 1 Then
                            Utils.SetShapeRotation(obj, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0, Math.PI / 180 * 0)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, Math.PI / 2)
                            obj.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -dAngle * (Math.PI / 180))
                        End If

                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns 0 for a shape with no variable component or whose first one is not named
    ''' HWComponent, otherwise the stored number converted implicitly to Integer.
    ''' </summary>
    Private Function GetShapeConfigIndex(ByVal objShape As Object) As Integer
        GetShapeConfigIndex = 0
        'se ha una componente variabile questo significa hw standard e va aggiunto
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objC As Object
            objC = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            ' The name comes from slot 1 and the configuration index from slot 10 of the same
            ' first variable component.
            If objC.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent" Then
                GetShapeConfigIndex = objC.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value 'indice di configurazione
            End If

        End If
    End Function

    ''' <summary>
    ''' Collects, in collection order from index 1, shapes whose index equals iConfigIndex; with 0
    ''' this also returns every non-hardware shape, since those report 0.
    ''' </summary>
    Private Function GetShapesRelatedToConfig(ByVal objAssemblyShapes As Object, ByVal iConfigIndex As Integer) As ArrayList
        GetShapesRelatedToConfig = New ArrayList
        If objAssemblyShapes.Count > 0 Then
            For iShape As Integer = 1 To objAssemblyShapes.Count
                If GetShapeConfigIndex(objAssemblyShapes.item(iShape)) = iConfigIndex Then
                    GetShapesRelatedToConfig.Add(objAssemblyShapes.item(iShape))
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' The comparison is strict, so with 2 shapes at 3 and 4 are returned but not 2, and
    ''' non-hardware shapes are excluded for any index of 0 or more.
    ''' </summary>
    Private Function GetShapesGreatherThanConfig(ByVal objAssemblyShapes As Object, ByVal iConfigIndex As Integer) As ArrayList
        'ricava tutti gli shape che sono maggiori della configurazione considerata
        GetShapesGreatherThanConfig = New ArrayList
        If objAssemblyShapes.Count > 0 Then
            For iShape As Integer = 1 To objAssemblyShapes.Count
                If GetShapeConfigIndex(objAssemblyShapes.item(iShape)) > iConfigIndex Then
                    GetShapesGreatherThanConfig.Add(objAssemblyShapes.item(iShape))
                End If
            Next
        End If
    End Function


End Class
