' Places hardware on a part's face and helps other Hardware code with related tasks. It finds the
' face index and the picked vertex, and builds the face rotation as an axis and an angle. It reads
' and writes hardware settings in the first variable component of an assembly. It copies BOM data
' from a hardware file's custom properties, and it turns panel-relative position expressions into
' shape expressions. Before calling SetActiveTransformOnVertex and PlaceHWComponents,
' PreviewHardwareOnPanel fills the shared m_ fields (part shape, body, indices, arrow length).
' markShapesVisibility records the suppressed element IDs, and restoreDisplayStatus later applies
' that list again.
Imports ICAOCommon
Imports interop
Imports System.Runtime.InteropServices
Imports tt = Infragistics.Win.UltraWinTree
Imports System.Reflection
Partial Public Class Hardware
    'Face Plane Normal Info

    Public Sub SwitchToFace()
        ' Face placement turns off edge placement and shows the origin. The body is then searched
        ' for the index of m_lSelectedFace. If the ID is not found, m_iIdxSelectedFace keeps its
        ' previous value.
        m_bPlacementOnEdge = False
        m_bDisplayOrigin = True
        Dim cIZBodyFace As ValvaVik.IZBodyFace = m_cIZBody

        Dim vIDFaces As Object = m_cIZBody.GetFaceIds()
        For i As Integer = 0 To UBound(vIDFaces) 'Leggo tutte le facce
            If m_lSelectedFace = vIDFaces(i) Then
                m_iIdxSelectedFace = i
                Exit For
            End If
        Next
        ' Only external vertices are candidates, so the transform snaps to a real corner of the
        ' face.
        Dim vIDVertices As Object = GetExternalVertex(cIZBodyFace, m_lSelectedFace) 'Seleziono tutte (GetExternalVertex escludo i vertici sugli archi in body senza spigolo)
        Dim cIZBodyVertex As ValvaVik.IZBodyVertex

        Dim dOldDistance As Double
        Dim iMin As Integer = 0
        cIZBodyVertex = m_cIZBody
        ' Holds UBound, which is the vertex count minus one. Four vertices give 3.
        m_iVertices = UBound(vIDVertices)
        For i As Integer = 0 To UBound(vIDVertices) 'cerco tutti quelli sulla faccia
            Dim vPos As Object = cIZBodyVertex.GetPosition(vIDVertices(i))
            ' Vertex positions are multiplied by 1000 before they are compared with the stored
            ' pick point. The loop keeps the first vertex with the smallest distance, so ties go
            ' to the lower index.
            Dim dDistance As Double = Utils.GetPointDistance(m_dPickPointX, m_dPickPointY, m_dPickPointZ, vPos(0) * 1000, vPos(1) * 1000, vPos(2) * 1000)
            If i = 0 Then
                dOldDistance = dDistance
                iMin = i
            Else
                If dDistance < dOldDistance Then
                    dOldDistance = dDistance
                    iMin = i
                End If
            End If
        Next
        m_iSelectedVertex = vIDVertices(iMin)
        m_iIdxSelectedVertex = iMin
        ' The transform is set on the nearest vertex. The part is then made 35 transparent so the
        ' hardware stays visible.
        Me.SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)
        SetTransparency.SetSurfaceTransparent(m_objTShapePart.instanceshape, 35)
    End Sub

    ''' <summary>
    ''' The type is stored as number variable 1 of the assembly's first variable component, which is
    ''' the same slot GetTypeOfHardware reads.
    ''' </summary>
    Private Sub SetTypeOfHardware(ByVal objAss As Object, ByVal iType As Integer)
        Dim objVarComp As Object = objAss.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = iType
    End Sub
    Private Function GetVersionOfHardware(ByVal objAss As Object) As Integer
        Dim iVersion As Integer
        Try
            Dim objVarComp As Object = objAss.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
            ' The version is read from name variable 2. Val parses its leading digits, and any
            ' failure (missing component, bad value) leaves the result at 0.
            iVersion = Val(objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value)
        Catch ex As Exception

        End Try
        Return iVersion
    End Function
    Private Function GetTypeOfHardware(ByVal objAss As Object) As Integer
        Dim iType As Integer
        Try
            Dim objVarComp As Object = objAss.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
            ' If the component or variable is missing, the exception is swallowed and 0 is
            ' returned.
            iType = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
        Catch ex As Exception

        End Try
        Return iType
    End Function
    Private Sub SetGridMultiPlacement(ByVal objAss As Object, ByVal iType As Boolean)
        Dim objVarComp As Object = objAss.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
        ' The flag is stored as number variable 2. CInt(True) gives -1 and False gives 0, and
        ' GetGridMultiPlacement reads the slot back as a Boolean.
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = CInt(iType)
    End Sub
    Private Function GetGridMultiPlacement(ByVal objAss As Object) As Boolean
        Dim iType As Boolean
        Try
            Dim objVarComp As Object = objAss.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
            ' Any nonzero stored number converts to True. On failure the result stays False.
            iType = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
        Catch ex As Exception

        End Try
        Return iType
    End Function
    'In questa funzione viene passato solo il nome della configurazione
    Public Function PreviewHardwareOnPanel(ByVal objPart As Object, _
                                           ByVal strConfFile As String, _
                                           ByVal iIDFace As Integer, _
                                           ByVal iIDVertex As Integer, _
                                           ByVal iDirection As Integer, _
                                           ByVal iPreviewMode As Integer) As Boolean
        ' iIDFace and iIDVertex are 1-based and are stored as 0-based indices. A direction of 0 is
        ' treated as 1.
        m_iVersion = VERSION

        If iDirection = 0 Then iDirection = 1
        m_iIdxSelectedFace = iIDFace - 1
        m_iIdxSelectedVertex = iIDVertex - 1

        ' objPart is resolved to its tree shape on the current page. From there the code gets the
        ' part's body, which m_cIZBody and m_cIZBodyEdge share.
        m_objTShapePart = Utils.XFormShapeToTreeShape(m_objPage.shape.childshapes, objPart)

        m_lIDPart = m_objTShapePart.InstanceShape.SystemID
        Dim cIZElement As ValvaVik.IZElement = Utils.XFormTShapeToIZElement(m_objTShapePart)
        Dim cIZPart As ValvaVik.IZPart = cIZElement
        m_cIZBody = cIZPart.GetBody(True)
        m_cIZBodyEdge = m_cIZBody
        'Se la dimensione della freccia non è stata calcolata allora la calcolo
        If m_dblLArrow = 0 Then
            ' The arrow length is computed only once, while it is still 0, and reused afterwards.
            ' Camera scale 9 gives field 10, so parameter 9.01/11 ≈ 0.819 and arrow 120*0.829 ≈
            ' 99.5. Scale 100 gives ≈108.3, which is then multiplied by 5 to ≈541.
            Dim dFieldOfView As Double = m_objTShapePart.InstanceShape.Page.ActivePane.Camera.FieldOfView
            m_objTShapePart.InstanceShape.Page.ActivePane.Camera.FieldOfView = dFieldOfView
            Dim dCameraScale As Double = m_objTShapePart.InstanceShape.Page.ActivePane.Camera.Scale
            dFieldOfView = dCameraScale / 0.9
            Dim dblRcpParameter As Double = (dCameraScale + 0.01) / (dFieldOfView + 1.0)
            m_dblLArrow = 120 * (dblRcpParameter + 0.01)
            If dCameraScale > 90 Then
                m_dblLArrow = m_dblLArrow * 5
            End If
        End If

        Dim cIZBodyFace As ValvaVik.IZBodyFace = m_cIZBody
        Dim vIDFaces As Array = m_cIZBody.GetFaceIds()

        Dim cPoint As ValvaVik.ZMathPoint = Nothing
        Dim cNormal As ValvaVik.ZMathVector = Nothing
        ' The face is chosen by index into the body's face ID list. Its mid point and normal feed
        ' the rotation matrix.
        cIZBodyFace.GetFaceMidInfo(vIDFaces(m_iIdxSelectedFace), cPoint, cNormal)

        ' The local face rotation is kept as an axis and an angle, and a second pair holds the
        ' same rotation composed with the part instance's placement.
        Dim cMatrix As ICAOCommon.ICMatrix4d = GetFaceRotationMtrx(cPoint.X, cPoint.Y, cPoint.Z, cNormal.X, cNormal.Y, cNormal.Z)
        cMatrix.GetVectorAxisAndAngle(m_cFaceRotationVec, m_dFaceRotationAngle)

        Dim globalMtrx As ICAOCommon.ICMatrix4d = GetGlobalFaceRotationMtrx(m_objTShapePart.instanceshape, cMatrix)
        globalMtrx.GetVectorAxisAndAngle(m_cFacePartRotationVec, m_dFacePartRotationAngle)

        ' The direction is set after the vertex transform, which picks one of its own outside edit
        ' mode, as the placement does.
        Me.SetActiveTransformOnVertex(m_iIdxSelectedVertex, m_iIdxSelectedFace)

        ' The direction is stored only after SetActiveTransformOnVertex. This keeps the caller's
        ' value instead of one chosen during the vertex transform.
        m_iAxPlacementDir = iDirection

        ' Hardware is placed only when a configuration file name is given and it loads with at
        ' least one entry. Otherwise only the transforms and the arrow size are prepared.
        If strConfFile <> "" Then
            m_cConfigurations = DataUtils.getHWConfigurationSetting(strConfFile)
            If Not m_cConfigurations Is Nothing Then
                If m_cConfigurations.Count > 0 Then
                    Me.PlaceHWComponents(iPreviewMode, False, False, Nothing)
                End If
            End If
        End If
    End Function

    Public Sub AddFileAttributes(ByVal strHWFile As String, ByVal cIZelement As ValvaVik.IZElement)
        Dim objSumInfo As Object = Nothing
        Try
            Dim strAppFolder As String = Utils.GetAppFolder()
            If Not strAppFolder.EndsWith("\") Then strAppFolder += "\"

            ' The DSOFile interop assembly is loaded by reflection from the bin folder under the
            ' application folder, and its document-properties object is created late-bound.
            Dim objAssembly As [Assembly] = [Assembly].LoadFrom(strAppFolder + "bin\Interop.Dsofile.dll")
            objSumInfo = objAssembly.CreateInstance("DSOFile.OleDocumentPropertiesClass")
            objSumInfo.Open(strHWFile, True, 2)

            Dim strUnitPrice As String = ""
            Dim strDescription As String = ""
            Dim strPartNumber As String = ""
            Dim strNotes As String = ""
            Dim objCustomProperty As Object

            ' Only custom properties with a nonzero Type are read. When a name repeats, the last
            ' match wins.
            For Each objCustomProperty In objSumInfo.CustomProperties
                If objCustomProperty.Type <> 0 Then
                    If objCustomProperty.Name = "GARDENIAUnitPrice" Then strUnitPrice = objCustomProperty.Value
                    If objCustomProperty.Name = "GARDENIADescription" Then strDescription = objCustomProperty.Value
                    If objCustomProperty.Name = "GARDENIAPartNumber" Then strPartNumber = objCustomProperty.Value
                    If objCustomProperty.Name = "GARDENIANotes" Then strNotes = objCustomProperty.Value
                End If
            Next objCustomProperty

            Try
                ' A BOM part number or description is written only when the file has a value and
                ' the element's field is empty, so existing element values are never overwritten.
                If cIZelement.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZAssemblyComponent As ValvaVik.IZAssembly = cIZelement
                    If strPartNumber <> "" And cIZAssemblyComponent.BOMPartNumber = "" Then
                        cIZAssemblyComponent.BOMPartNumber = strPartNumber
                    End If
                    If strDescription <> "" And cIZAssemblyComponent.BOMDescription = "" Then
                        cIZAssemblyComponent.BOMDescription = strDescription
                    End If
                Else
                    Dim cIZPartComponent As ValvaVik.IZPart = cIZelement
                    If strPartNumber <> "" And cIZPartComponent.BOMPartNumber = "" Then
                        cIZPartComponent.BOMPartNumber = strPartNumber
                    End If
                    If strDescription <> "" And cIZPartComponent.BOMDescription = "" Then
                        cIZPartComponent.BOMDescription = strDescription
                    End If
                End If
                ' Notes and unit price become custom properties of the element. Their failure is
                ' caught on its own, so the document is still closed below.
                Try
                    Dim cIZCustomProp As ValvaVik.IZCustomPropMgr = cIZelement(True)
                    If strNotes <> "" Then
                        cIZCustomProp.AddCustomProp(My.Resources.SN_NOTES, strNotes, True)
                    End If
                    If strUnitPrice <> "" Then
                        cIZCustomProp.AddCustomProp("GARDENIA_PRICE", strUnitPrice, True)
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            ' Closing on the normal path and again in the outer handler keeps the properties file
            ' from staying open when reading or copying fails.
            objSumInfo.Close()
            objSumInfo = Nothing
        Catch ex As Exception
            If Not objSumInfo Is Nothing Then
                Try
                    objSumInfo.close()
                Catch ex2 As Exception
                End Try
            End If
        End Try
    End Sub

    Private Sub SetHWParametricalPosition(ByVal objHWShape As Object, _
                                             ByVal strPositionalParam As String)
        ' Nothing is done for an empty expression or for edge placement.
        If strPositionalParam = "" Then Exit Sub
        If m_bPlacementOnEdge Then Exit Sub
        Dim strPositionalParamToPanel As String = GetExpressionToPanel(strPositionalParam)
        ' Direction 2 writes the expression into the first position slot, and every other
        ' direction writes it into the second. A reversed normal prefixes the expression with a
        ' minus sign.
        If m_iAxPlacementDir = 2 Then
            If m_bNormalReversed Then
                strPositionalParamToPanel = "-" + strPositionalParamToPanel
            End If
            Utils.SetShapeExpressionPositions(objHWShape, strPositionalParamToPanel, "", "")
        Else
            If m_bNormalReversed Then
                strPositionalParamToPanel = "-" + strPositionalParamToPanel
            End If
            Utils.SetShapeExpressionPositions(objHWShape, "", strPositionalParamToPanel, "")
        End If
    End Sub
    Private Function GetExpressionToPanel(ByVal strReadable As String) As String
        Dim strExpr As String = ""
        If strReadable <> "" Then
            Dim strExprShape As String = m_objTShapePart.instanceshape.SystemName
            Dim strExprApp As String = strReadable
            ' The S, H and L references are replaced with paths to the panel's Shape1 parameters,
            ' so the hardware position follows the panel dimensions.
            strExprApp = ExprReplace(strExprApp, "S", "Parent\Parent\" + strExprShape + "\Shape1\Params\S")
            strExprApp = ExprReplace(strExprApp, "H", "Parent\Parent\" + strExprShape + "\Shape1\Params\H")
            strExprApp = ExprReplace(strExprApp, "L", "Parent\Parent\" + strExprShape + "\Shape1\Params\L")
            strExpr = strExprApp
        End If
        Return strExpr
    End Function
    Private Function IsFaceTOPorBOTTOM() As Boolean
        Dim cPoint As ValvaVik.ZMathPoint = Nothing
        Dim cNormal As ValvaVik.ZMathVector = Nothing
        ' The selected face is looked up by its ID, not by the stored index, and its normal is
        ' compared with the Z axis.
        Dim cVectZ As New ICVector4d
        Dim cVFaceNorm As New ICVector4d

        Dim cIZBodyFace As ValvaVik.IZBodyFace = m_cIZBody
        cIZBodyFace.GetFaceMidInfo(m_lSelectedFace, cPoint, cNormal)
        cVectZ.SetPosition(0, 0, 1)
        cVFaceNorm.SetPosition(cNormal.X, cNormal.Y, cNormal.Z)

        ' Any colinear status other than CInvalid, against the vector (0, 0, 1), returns True.
        If cVFaceNorm.GetColinearStatus(cVectZ) = ICVector4d.ICColinearStatus.CInvalid Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Walks every top-level element of the scene and records, depth first, the ID of each
    ''' suppressed element. The caller must pass an initialized array, because its Length is used to
    ''' grow it.
    ''' </summary>
    Private Sub markShapesVisibility(cIZSceneDoc As ValvaVik.IZSceneDoc, ByRef iSuppressedList As Integer())
        Dim cIZelem As ValvaVik.IZElement = cIZSceneDoc.GetFirstChild()
        While Not cIZelem Is Nothing
            traverseAssemblyAndMarkShapesVisibility(cIZelem, iSuppressedList)
            cIZelem = cIZSceneDoc.GetNextChild()
        End While
    End Sub
    Private Sub traverseAssemblyAndMarkShapesVisibility(cIZelem As ValvaVik.IZElement, ByRef iSuppressedList As Integer())
        If Not cIZelem Is Nothing Then
            If cIZelem.GetStateStatus(ValvaVik.eZElementState.Z_SUPPRESSED) Then
                ' The array grows by one slot for each suppressed element found.
                Array.Resize(iSuppressedList, iSuppressedList.Length + 1)
                iSuppressedList(iSuppressedList.Length - 1) = cIZelem.Id
            End If
            ' Only assemblies are descended into, using that assembly's own child iteration.
            If cIZelem.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZelemParent As ValvaVik.IZElement = cIZelem.GetFirstChild()

                While Not cIZelemParent Is Nothing
                    traverseAssemblyAndMarkShapesVisibility(cIZelemParent, iSuppressedList)
                    cIZelemParent = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub
    ''' <summary>
    ''' Goes back over the scene and uses the list from markShapesVisibility to decide each
    ''' element's suppression state.
    ''' </summary>
    Private Sub restoreDisplayStatus(cIZSceneDoc As ValvaVik.IZSceneDoc, iSuppressedList As Integer())
        Dim cIZelem As ValvaVik.IZElement = cIZSceneDoc.GetFirstChild()
        While Not cIZelem Is Nothing
            restoreDisplayStatusElement(cIZelem, iSuppressedList)
            cIZelem = cIZSceneDoc.GetNextChild()
        End While
    End Sub
    Private Sub restoreDisplayStatusElement(cIZelem As ValvaVik.IZElement, iSuppressedList As Integer())
        If Not cIZelem Is Nothing Then
            ' An element in the list is suppressed again. Any other element is unsuppressed,
            ' except sheet-metal parts, which are unsuppressed only when folded and otherwise left
            ' as they are.
            Dim index As Integer = Array.IndexOf(iSuppressedList, cIZelem.Id)
            If index < 0 Then
                If cIZelem.Type = ValvaVik.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Dim cIZSheetMetalPart As ValvaVik.IZSheetMetalPart = cIZelem
                    If cIZSheetMetalPart.IsFolded Then
                        cIZelem.SetSuppressState(False)
                    End If
                Else
                    cIZelem.SetSuppressState(False)
                End If
            Else
                cIZelem.SetSuppressState(True)
            End If
            ' Children are restored after their assembly, so nested elements get their own
            ' recorded state.
            If cIZelem.Type = ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZelemParent As ValvaVik.IZElement = cIZelem.GetFirstChild()

                While Not cIZelemParent Is Nothing
                    restoreDisplayStatusElement(cIZelemParent, iSuppressedList)
                    cIZelemParent = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub

End Class
