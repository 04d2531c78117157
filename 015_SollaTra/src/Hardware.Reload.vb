' Reloads hardware assemblies already placed on a part, and refreshes every hardware feature under
' a chosen shape. ReloadComponent re-reads an assembly's attributes, finds its associated part,
' clears its drill holes and group shapes, recomputes the selected face's frame and places the
' assembly again. ReloadSelection runs ReloadComponent for each selected hardware assembly.
' StartElaborateHWOnTShape shows a progress dialog, unsuppresses the shape and its ancestors, then
' updates a compound shape directly or walks a group recursively through
' UpdateHWFeaturesInAssembly. These methods share class fields, so m_objPage and the progress
' controls must be set before UpdateHWFeaturesInAssembly runs.
Imports System.Runtime.InteropServices
Imports ICADApi
Imports interop.IRONCAD
Imports interop.ICApi
Imports interop.ValvaVik
Imports ICADSrvMgr
Imports ICAOCommon
Imports JalsarioMain.Utils
Imports GARDENIAPannello.GardeniaGlobals
Imports GARDENIADrill
Imports SollaTra.DlgAcputerParameterValue
Imports GARDENIASafeLib

Partial Public Class Hardware


#Region " Reload "

    ''' <Summary> 
    ''' Called by Reaload event
    ''' </Summary>
    Public Sub ReloadComponent(ByVal objTShapeHWAss As Object)
        ' Any exception outside the inner Try is caught here and ignored, so a failure simply ends
        ' the reload at that point.
        Try
            m_objAssElements = objTShapeHWAss.instanceshape
            m_cIZAssElements = XFormTShapeToIZElement(objTShapeHWAss)

            ' The first triGroup component of the assembly holds the shapes that are removed
            ' further down.
            Dim cTriGroup As Object = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
            Dim objShapes As Object = cTriGroup.Shapes

            ' The part is searched for only when the stored ID is positive. It is looked up as a
            ' compound shape among the children of the assembly's parent, and if it is not found
            ' nothing is changed.
            m_lIDPart = GetIDOfAssociatedPart()
            If m_lIDPart > 0 Then
                m_objTShapePart = findTShapePartInAssembly(objTShapeHWAss.Parent.ChildShapes, DordaTra.EyeShapeTypes.triCompoundShape, m_lIDPart)
                If m_objTShapePart IsNot Nothing Then

                    Dim cDrill As New Drill

                    ' Holes drilled by each child of the assembly are removed before it is placed
                    ' again, so the new placement does not add to the old holes.
                    For i As Integer = 1 To objTShapeHWAss.childshapes.count
                        cDrill.RemoveDrillHolesCreatedByTShape(objTShapeHWAss.childshapes.item(i))
                    Next

                    'rimuovo le parti filtrate
                    For i As Integer = objShapes.Count To 1 Step -1
                        ' Going from Count down to 1 keeps the remaining indices valid while items
                        ' are removed; a forward loop would skip the item after each removal.
                        objShapes.remove(objShapes.Item(i))
                    Next

                    ' If anything below fails, the Catch undoes the feature suppression, but only
                    ' when editing had already begun.
                    Try
                        'clear alla lista delle configurazioni....
                        m_cConfigurations.Clear()
                        ' The configuration list and its index are reset so the attributes read
                        ' next start from an empty list.
                        m_iIdxConfig = 0

                        m_iTypeHardware = GetTypeOfHardware(m_objAssElements)
                        m_bGridMultiPlacement = GetGridMultiPlacement(m_objAssElements)

                        ' Placement runs only when the attributes are read successfully and the
                        ' hardware is not placed on an edge. Edge hardware keeps the clearing done
                        ' above and is not placed again.
                        If GetAttributesFromHWAssembly(m_cIZAssElements) Then
                            If Not m_bPlacementOnEdge Then
                                m_bOnEdit = True
                                ' Features stay suppressed while placing and are restored at the
                                ' end, or in the Catch.
                                SetFeaturesSuppressedState(True)

                                Dim cIZElement As interop.ValvaVik.IZElement = XFormTShapeToIZElement(m_objTShapePart)
                                Dim cIZPart As interop.ValvaVik.IZPart = cIZElement
                                m_cIZBody = cIZPart.GetBody(True)
                                ' The same body object is used through its IZBodyFace interface
                                ' for the face queries below.
                                Dim cBodyFace As interop.ValvaVik.IZBodyFace = m_cIZBody
                                Dim liFaceIds As Object = m_cIZBody.GetFaceIds()
                                ' The face index read from the attributes selects the face ID from
                                ' the body's face ID array.
                                m_lSelectedFace = liFaceIds(m_iIdxSelectedFace)


                                Dim vertices As Object = GetExternalVertex(cBodyFace, m_lSelectedFace)
                                ' The upper bound of the first dimension is stored; for a
                                ' zero-based array of four vertices this is 3.
                                m_iVertices = UBound(vertices, 1)

                                Dim cPoint As interop.ValvaVik.ZMathPoint = Nothing
                                Dim mathVect As interop.ValvaVik.ZMathVector = Nothing


                                ' The mid point and normal of the selected face are returned
                                ' through the ByRef point and vector.
                                cBodyFace.GetFaceMidInfo(liFaceIds(m_iIdxSelectedFace), cPoint, mathVect)
                                ' The face frame is built from the mid point and normal and stored
                                ' as an axis and angle. It is then combined with the part instance
                                ' to get the axis and angle in global terms.
                                Dim cFaceRotMtrx As ICMatrix4d = GetFaceRotationMtrx(cPoint.X, cPoint.Y, cPoint.Z, mathVect.X, mathVect.Y, mathVect.Z)
                                cFaceRotMtrx.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)
                                Dim cFacePartRotMtrx As ICMatrix4d = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cFaceRotMtrx)
                                cFacePartRotMtrx.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

                                SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)
                                m_bIsFaceTOPorBOTTOM = IsFaceTOPorBOTTOM()

                                ' Position parameters are read again only when they have changed.
                                Dim bParametersChanged As Boolean = IsPositionParametersChanged()

                                If bParametersChanged Then
                                    GetPositionParameters()
                                End If

                                'demo 2011: modifica per la gestione del piano di earth
                                SetHWAssemblyPosition()

                                PlaceHWOnPart(True)
                                SetFeaturesSuppressedState(False)
                            End If
                        End If
                    Catch ex As Exception
                        If m_bOnEdit Then
                            SetFeaturesSuppressedState(False)
                            m_bOnEdit = False
                        End If
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only selected tree shapes that are hardware assemblies are collected. The COM collection is
    ''' indexed from 1 and the list from 0.
    ''' </summary>
    Private Sub ReloadSelection(ByVal objPage As Object)

        Dim cListPart As New List(Of Object)

        For i As Integer = 1 To objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Count
            Dim obj As Object = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Item(i)
            If IsAssemblyHW(obj.InstanceShape) Then
                cListPart.Add(obj)
            End If
        Next

        If cListPart.Count > 0 Then

            For i As Integer = 0 To cListPart.Count - 1
                Dim objAss As Object = cListPart.Item(i)
                ReloadComponent(objAss)
            Next
        End If

    End Sub

#End Region

#Region " Start Elaboration "

    ''' <summary>
    ''' With bSilent the dialog is closed at once; otherwise its close timer is enabled once the
    ''' work is done.
    ''' </summary>
    Public Sub StartElaborateHWOnTShape(ByVal objTreeShape As Object, Optional ByVal bSilent As Boolean = False)
        If objTreeShape Is Nothing Then Exit Sub

        Dim f As New dlgUpdatingHW
        Dim objPage As Object = objTreeShape.application.activepage
        m_objPage = objPage
        m_bApplyDrills = False
        m_bUpdatePlacement = True

        m_cProgressBar = f.ProgressBar
        m_cLblHWAssCount = f.lblHWAss
        m_cLblHWElmCount = f.LblHWElms

        Dim objApp As Object = objPage.application
        Dim numHND As Integer = objApp.hwnd
        ' The application's window handle is wrapped so the progress dialog is owned by the main
        ' window.
        Dim win As New Win32HWNDWrapper(numHND)
        f.Show(win)

        ' A compound shape has its features updated directly, and a group is walked through its
        ' children. Shapes of any other type only get the progress bar filled.
        If objTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
            'Update delle features jalsario
            Dim objShapeParent As Object = GetAndUnsuppressParent(objTreeShape)
            objShapeParent.instanceshape.suppressed = False
            m_objPage.updatedisplay()

            UpdateAllJalsarioFeatures(objTreeShape)

        ElseIf objTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
            'Aggiorna tutte le componenti jalsario aggiunte come figlie
            Dim objShapeParent As Object = GetAndUnsuppressParent(objTreeShape)
            'Aggiorna le feature
            UpdateHWFeaturesInAssembly(objTreeShape.ChildShapes)
            objShapeParent.instanceshape.suppressed = False
            m_objPage.updatedisplay()
        End If

        ' The bar is set to full at the end whatever count was reached.
        f.ProgressBar.Value = f.ProgressBar.Maximum
        f.btnCancel.Enabled = True
        f.TimerCloseDialod.Enabled = True

        If bSilent Then
            f.Close()
            f.Dispose()
        End If

        objPage.Update()
    End Sub


    ''' <summary>
    ''' Walks up the parent chain and unsuppresses each shape, returning the topmost one reached.
    ''' The loop stops when a parent is Nothing or reading it throws. For example, a part in a group
    ''' in a root group has all three unsuppressed, and the root is returned.
    ''' </summary>
    Private Function GetAndUnsuppressParent(ByVal objTreeShape As Object) As Object
        Dim objShape As Object = objTreeShape
        objShape.instanceshape.suppressed = False
        Dim objParent As Object = objShape
        Do
            Try
                objShape = objShape.parent
                If objShape IsNot Nothing Then
                    objShape.instanceshape.suppressed = False
                    objParent = objShape
                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop While objShape IsNot Nothing

        Return objParent
    End Function


    ''' <summary>
    ''' Aggiornamento delle componenti jalsario inserite direttamente come figlie di un gruppo
    ''' </summary>
    Private Sub UpdateHWFeaturesInAssembly(ByVal pChildShapes As Object)
        ' Errors continue with the next statement, so one failing child does not stop the walk
        ' over its siblings.
        On Error Resume Next
        If pChildShapes Is Nothing Then
            Exit Sub

        End If
        updateProgressBar()
        For Each iTreeShape As Object In pChildShapes
            If iTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                ' Empty groups are deleted rather than walked.
                If iTreeShape.childshapes.count = 0 Then
                    Dim ocnt2 As New SceneUtils
                    ocnt2.DeleteShape(iTreeShape.instanceshape)
                Else

                    ' Hardware assemblies are skipped. Other groups have any drawer updated and
                    ' are then walked recursively.
                    If Not IsAssemblyHW(iTreeShape.InstanceShape) Then
                        updateProgressBar()
                        Debug.Print(iTreeShape.InstanceShape.Name)

                        If IsDrawerAssembly(iTreeShape.InstanceShape) Then
                            UpdateDrawer(iTreeShape)
                        End If

                        'carica tutti i componenti jalsario nell'assemblies
                        UpdateHWFeaturesInAssembly(iTreeShape.ChildShapes)
                    End If
                End If

            ElseIf iTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                updateProgressBar()
                Debug.Print(iTreeShape.InstanceShape.Name)

                ' The compound shape's ancestors are unsuppressed before its features are updated,
                ' and the display is refreshed before and after.
                Dim objShapeParent As Object = GetAndUnsuppressParent(iTreeShape)
                objShapeParent.instanceshape.suppressed = False
                m_objPage.updatedisplay()

                'Aggiorna le feature
                UpdateAllJalsarioFeatures(iTreeShape)
                m_objPage.updatedisplay()
            End If
        Next
        On Error GoTo 0
    End Sub

#End Region


End Class
