' Draws wire lines in the active 3D scene that show how parts moved between the default
' configuration and the currently active one, or suppresses or deletes such lines.
' StartElaboration drives everything: GetOKEHWELm first collects components found under
' unsuppressed group shapes whose first variable is named "HWAssembly". GetStartPositions and
' GetEndPositions then read global positions of each component, its connectors and its parent
' origin while the default and the active configuration are activated in turn. ElaborateLines
' turns each pair of positions into a wire named after the active configuration, and
' SetVisibilityInConfig suppresses the new wires in the default configuration. The component list
' and both position dictionaries live only for one StartElaboration call and are cleared in its
' Finally block.
Imports System.Windows.Forms
Imports interop.ValvaVik
Imports System.Collections.Generic
Imports System.Linq


''' <summary>
''' Create one instance per application object and call StartElaboration for each run; all other
''' members are private helpers that read or fill the fields below, so they depend on the order in
''' which StartElaboration calls them.
''' </summary>
Public Class ExplosionLines

    ''' <summary>
    ''' Application object given to the constructor; every scene document access goes through its
    ''' ActiveDoc.
    ''' </summary>
    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp
    ''' <summary>
    ''' Wire elements created during the current ElaborateLines pass, grown one at a time.
    ''' ElaborateLines uses it to tell its own new wires from older ones, and SetVisibilityInConfig
    ''' suppresses them and then sets it back to Nothing.
    ''' </summary>
    Private m_c3DWires() As interop.ValvaVik.IZElement
    ''' <summary>
    ''' Active page of the first shape passed to StartElaboration; GetOKEHWELm looks up connector
    ''' elements through the first child of its shape tree.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Shapes collected by GetOKEHWELm, grown with Array.Resize. Nothing means no component has
    ''' been found yet; StartElaboration resets it to Nothing when it finishes.
    ''' </summary>
    Private m_cHWComponents As Object()
    ''' <summary>
    ''' Global positions read while the default configuration is active, keyed by a shape tsid or by
    ''' an element Id. A parent entry holds one origin; a component entry holds one position per
    ''' connector, or only its origin when it has no connectors.
    ''' </summary>
    Private m_cHWStartPos As Dictionary(Of Integer, ICAOCommon.ICVector4d())
    ''' <summary>
    ''' Same layout as the start dictionary, filled while the configuration that was active at the
    ''' start of the call is active again. ElaborateLines reads both with the same keys and indexes.
    ''' </summary>
    Private m_cHWEndPos As Dictionary(Of Integer, ICAOCommon.ICVector4d())
    Public Sub New(ByVal cIZBase As interop.ValvaVik.IZBaseApp)
        m_cIZBaseApp = cIZBase
    End Sub
    ''' <summary>
    ''' Runs one full pass over the given top shapes. bDelete removes existing wires of the active
    ''' configuration instead of creating any; otherwise bCreation allows new wires, and bSuppress
    ''' sets the suppressed state of existing matching wires and blocks creation. bDashed draws each
    ''' line as short dashes. Exceptions not swallowed in the helpers reach the caller after the
    ''' Finally block has reset the state.
    ''' </summary>
    Public Sub StartElaboration(ByVal objTShapes() As Object, ByVal bSuppress As Boolean, ByVal bCreation As Boolean, ByVal bDelete As Boolean, ByVal bDashed As Boolean)

        ' New dictionaries for each call, so positions from a previous run are never reused.
        m_cHWStartPos = New Dictionary(Of Integer, ICAOCommon.ICVector4d())
        m_cHWEndPos = New Dictionary(Of Integer, ICAOCommon.ICVector4d())

        Try
        ' With an empty array the page keeps whatever it held before, and the loop below collects
        ' nothing, so the call ends without changes.
        If objTShapes.Length > 0 Then m_objPage = objTShapes(0).application.activepage

        ' Each top shape is scanned recursively, and all of them append to the same component
        ' list.
        For i As Integer = 0 To objTShapes.Length - 1
            GetOKEHWELm(objTShapes(i))
        Next

        If m_cHWComponents IsNot Nothing AndAlso m_cHWComponents.Length > 0 Then
            ' Captured before the default configuration is activated below, so it is the
            ' configuration to return to and to read end positions in.
            Dim actblCfg As interop.ValvaVik.IZConfiguration = GetActiveConfig()

            ' Positions are only needed for creation. The default configuration is taken as the
            ' start state and the originally active one as the end state; Update is called after
            ' each switch so that the transforms read next reflect that configuration.
            If bCreation And Not bDelete Then
                Dim sceneDoc As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
                Dim cIZConfigurationMgr As interop.ValvaVik.IZConfigurationMgr = sceneDoc.ConfigurationMgr
                Dim startConfig As interop.ValvaVik.IZConfiguration = cIZConfigurationMgr.DefaultConfiguration
                startConfig.Activate(True)
                sceneDoc.Update()
                GetStartPositions()
                actblCfg.Activate(True)
                sceneDoc.Update()
                GetEndPositions()
            End If
            ' Called even without creation, because with bDelete it removes wires and otherwise it
            ' still applies bSuppress to existing wires.
            ElaborateLines(bSuppress, bCreation, bDelete, bDashed)
            ' Only wires made in this call are in the list; SetVisibilityInConfig also clears it.
            If bCreation And Not bDelete AndAlso Not m_c3DWires Is Nothing AndAlso m_c3DWires.Length > 0 Then
                SetVisibilityInConfig()
            End If
        End If

        Finally
        ' Runs on both normal completion and exception, so the next call starts with an empty
        ' component list; GetOKEHWELm only appends and would otherwise keep old components.
        m_cHWComponents = Nothing
        m_cHWStartPos.Clear()
        m_cHWEndPos.Clear()
        m_cHWStartPos = Nothing
        m_cHWEndPos = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Must run while the default configuration is active and after GetOKEHWELm has filled the
    ''' component list. Every stored position is in global coordinates, taken as the translation
    ''' part of a transform. An exception for one component is swallowed, keeping whatever entries
    ''' it had already added, and the loop goes on with the next one.
    ''' </summary>
    Private Sub GetStartPositions()
        For i As Integer = 0 To m_cHWComponents.Length - 1
            Dim cTShape As Object = m_cHWComponents(i)
            Try
                ' Several components usually share one parent, so the parent origin is stored
                ' once. Descendant ids can be shared by nested components and are overwritten; the
                ' component's own tsid uses Add, which throws on a duplicate; the Catch then drops
                ' only the remaining entries of this component.
                If Not m_cHWStartPos.ContainsKey(cTShape.parent.tsid) Then
                    Dim cCoord(0) As ICAOCommon.ICVector4d
                    ' The parent's origin is the translation of its transform to global
                    ' coordinates.
                    Dim cIZParentElm As interop.ValvaVik.IZElement = Utils.XFormTShapeToIZElement(cTShape.parent)
                    Dim dblX As Double, dblY As Double, dblZ As Double
                    Dim cIZElm As interop.ValvaVik.IZSceneElement = cIZParentElm
                    Dim mConv As interop.ValvaVik.IZMathMatrix = cIZElm.GetTransformToGlobal
                    mConv.GetTranslation(dblX, dblY, dblZ)
                    Dim cPosition = New ICAOCommon.ICVector4d
                    cPosition.SetPosition(dblX, dblY, dblZ)
                    cCoord(0) = cPosition
                    m_cHWStartPos.Add(cTShape.parent.tsid, cCoord)
                End If
                Dim cIZShapeElm As interop.ValvaVik.IZElement = Utils.XFormTShapeToIZElement(cTShape)
                Dim iActIZElmID() As Integer = Nothing
                ' Child elements with connectors, found at any assembly depth, get their own
                ' entries so they can be drawn when they also appear in the component list.
                If AreThereChildrenConnector(cIZShapeElm, iActIZElmID) Then
                    Dim cIZDoc As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
                    Dim cIZDocUtil As interop.ValvaVik.IZSceneDocUtility = cIZDoc
                    ' Ids come in the depth-first order in which AreThereChildrenConnector found
                    ' them.
                    For i2 As Integer = 0 To iActIZElmID.Length - 1
                        Dim cIZElm As interop.ValvaVik.IZElement = cIZDocUtil.GetElementById(iActIZElmID(i2))
                        Dim cIZConnectorMgr As interop.ValvaVik.IZConnectorMgr = cIZElm
                        If cIZConnectorMgr.GetConnectorsCount > 0 Then
                            ' One slot per connector, indexed like GetConnectorTransformByIndex,
                            ' so ElaborateLines can pair start and end positions by the same
                            ' index.
                            Dim cCoord(cIZConnectorMgr.GetConnectorsCount - 1) As ICAOCommon.ICVector4d
                            For j As Integer = 0 To cIZConnectorMgr.GetConnectorsCount - 1
                                Dim mMatrix As interop.ValvaVik.IZMathMatrix = cIZConnectorMgr.GetConnectorTransformByIndex(j)
                                Dim dX As Double, dY As Double, dZ As Double
                                mMatrix.GetTranslation(dX, dY, dZ)
                                Dim cIZElm2 As interop.ValvaVik.IZSceneElement = cIZElm
                                Dim mMatrix2 As interop.ValvaVik.IZMathMatrix = cIZElm2.GetTransformToGlobal
                                ' Composing the connector's local transform with the element's
                                ' global transform gives the connector in global coordinates; the
                                ' translation read after this is the one stored.
                                mMatrix.MultiplyBy(mMatrix2)
                                mMatrix.GetTranslation(dX, dY, dZ)
                                Dim cPosition = New ICAOCommon.ICVector4d
                                cPosition.SetPosition(dX, dY, dZ)
                                cCoord(j) = cPosition
                            Next
                            ' The indexer overwrites, so a later component that reaches the same
                            ' element just replaces its entry.
                            m_cHWStartPos(cIZElm.Id) = cCoord
                        End If
                    Next
                End If

                Dim cIZConnMgr As interop.ValvaVik.IZConnectorMgr = cIZShapeElm
                ' With connectors the component gets one position per connector; without any it
                ' gets its own origin as a single entry, so each stored array has at least one
                ' element.
                If cIZConnMgr.GetConnectorsCount > 0 Then
                    Dim cCoord(cIZConnMgr.GetConnectorsCount - 1) As ICAOCommon.ICVector4d
                    For i2 As Integer = 0 To cIZConnMgr.GetConnectorsCount - 1
                        Dim mMatrix As interop.ValvaVik.IZMathMatrix = cIZConnMgr.GetConnectorTransformByIndex(i2)
                        Dim X As Double, Y As Double, Z As Double
                        mMatrix.GetTranslation(X, Y, Z)

                        Dim cIZElm As interop.ValvaVik.IZSceneElement = cIZShapeElm
                        Dim mMatrix2 As interop.ValvaVik.IZMathMatrix = cIZElm.GetTransformToGlobal
                        mMatrix.MultiplyBy(mMatrix2)
                        mMatrix.GetTranslation(X, Y, Z)

                        Dim cPosition = New ICAOCommon.ICVector4d
                        cPosition.SetPosition(X, Y, Z)
                        cCoord(i2) = cPosition
                    Next
                    m_cHWStartPos.Add(cTShape.tsid, cCoord)
                Else
                    Dim X As Double, Y As Double, Z As Double
                    Dim cIZSceneElm As interop.ValvaVik.IZSceneElement = cIZShapeElm
                    Dim cIZSceneElm_Parent As interop.ValvaVik.IZSceneElement = cIZShapeElm.GetParent
                    Dim mTransfG As interop.ValvaVik.IZMathMatrix = cIZSceneElm_Parent.GetTransformToGlobal
                    ' The position transform is relative to the parent, so composing it with the
                    ' parent's global transform places the origin in global coordinates.
                    Dim mTransf As interop.ValvaVik.IZMathMatrix = cIZSceneElm.GetPositionTransform
                    mTransf.MultiplyBy(mTransfG)
                    mTransf.GetTranslation(X, Y, Z)
                    Dim cPosition = New ICAOCommon.ICVector4d
                    cPosition.SetPosition(X, Y, Z)
                    Dim cCoord(0) As ICAOCommon.ICVector4d
                    cCoord(0) = cPosition
                    m_cHWStartPos.Add(cTShape.tsid, cCoord)
                End If
            Catch ex As Exception

            End Try
        Next

    End Sub
    ''' <summary>
    ''' Mirror of GetStartPositions, run after the originally active configuration is activated
    ''' again, writing to the end dictionary with the same keys. ElaborateLines expects every key
    ''' read here to have been read at the start too, and a component to have the same connector
    ''' count in both configurations.
    ''' </summary>
    Private Sub GetEndPositions()
        For i As Integer = 0 To m_cHWComponents.Length - 1
            Dim cTShape As Object = m_cHWComponents(i)
            Try
                If Not m_cHWEndPos.ContainsKey(cTShape.parent.tsid) Then
                    Dim cCoord(0) As ICAOCommon.ICVector4d
                    Dim cIZParentElm As interop.ValvaVik.IZElement = Utils.XFormTShapeToIZElement(cTShape.parent)
                    Dim dblX As Double, dblY As Double, dblZ As Double
                    Dim cIZElm As interop.ValvaVik.IZSceneElement = cIZParentElm
                    Dim mConv As interop.ValvaVik.IZMathMatrix = cIZElm.GetTransformToGlobal
                    mConv.GetTranslation(dblX, dblY, dblZ)
                    Dim cPosition = New ICAOCommon.ICVector4d
                    cPosition.SetPosition(dblX, dblY, dblZ)
                    cCoord(0) = cPosition
                    m_cHWEndPos.Add(cTShape.parent.tsid, cCoord)
                End If
                Dim cIZShapeElm As interop.ValvaVik.IZElement = Utils.XFormTShapeToIZElement(cTShape)
                Dim iActIZElmID() As Integer = Nothing
                If AreThereChildrenConnector(cIZShapeElm, iActIZElmID) Then
                    Dim cIZDoc As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
                    Dim cIZDocUtil As interop.ValvaVik.IZSceneDocUtility = cIZDoc
                    For i2 As Integer = 0 To iActIZElmID.Length - 1
                        Dim cIZElm As interop.ValvaVik.IZElement = cIZDocUtil.GetElementById(iActIZElmID(i2))
                        Dim cIZConnectorMgr As interop.ValvaVik.IZConnectorMgr = cIZElm
                        If cIZConnectorMgr.GetConnectorsCount > 0 Then
                            Dim cCoord(cIZConnectorMgr.GetConnectorsCount - 1) As ICAOCommon.ICVector4d
                            For j As Integer = 0 To cIZConnectorMgr.GetConnectorsCount - 1
                                Dim mMatrix As interop.ValvaVik.IZMathMatrix = cIZConnectorMgr.GetConnectorTransformByIndex(j)
                                Dim dX As Double, dY As Double, dZ As Double
                                mMatrix.GetTranslation(dX, dY, dZ)
                                Dim cIZElm2 As interop.ValvaVik.IZSceneElement = cIZElm
                                Dim mMatrix2 As interop.ValvaVik.IZMathMatrix = cIZElm2.GetTransformToGlobal
                                mMatrix.MultiplyBy(mMatrix2)
                                mMatrix.GetTranslation(dX, dY, dZ)
                                Dim cPosition = New ICAOCommon.ICVector4d
                                cPosition.SetPosition(dX, dY, dZ)
                                cCoord(j) = cPosition
                            Next
                            m_cHWEndPos(cIZElm.Id) = cCoord
                        End If
                    Next
                End If


                Dim cIZConnMgr As interop.ValvaVik.IZConnectorMgr = cIZShapeElm
                If cIZConnMgr.GetConnectorsCount > 0 Then
                    Dim cCoord(cIZConnMgr.GetConnectorsCount - 1) As ICAOCommon.ICVector4d
                    For i2 As Integer = 0 To cIZConnMgr.GetConnectorsCount - 1
                        Dim mMatrix As interop.ValvaVik.IZMathMatrix = cIZConnMgr.GetConnectorTransformByIndex(i2)
                        Dim X As Double, Y As Double, Z As Double
                        mMatrix.GetTranslation(X, Y, Z)
                        Dim cIZElm As interop.ValvaVik.IZSceneElement = cIZShapeElm

                        Dim mTransposeToWorld As interop.ValvaVik.IZMathMatrix = cIZElm.GetTransformToGlobal
                        Dim tempMat3 As Object = cIZElm.GetTransformToParent

                        mMatrix.MultiplyBy(mTransposeToWorld)

                        mMatrix.GetTranslation(X, Y, Z)
                        Dim cPosition = New ICAOCommon.ICVector4d
                        cPosition.SetPosition(X, Y, Z)
                        cCoord(i2) = cPosition
                    Next
                    m_cHWEndPos.Add(cTShape.tsid, cCoord)
                Else
                    Dim X As Double, Y As Double, Z As Double
                    Dim cIZSceneElm As interop.ValvaVik.IZSceneElement = cIZShapeElm
                    Dim cIZSceneElm_Parent As interop.ValvaVik.IZSceneElement = cIZShapeElm.GetParent
                    Dim mTransfG As interop.ValvaVik.IZMathMatrix = cIZSceneElm_Parent.GetTransformToGlobal
                    Dim mTransf As interop.ValvaVik.IZMathMatrix = cIZSceneElm.GetPositionTransform
                    mTransf.MultiplyBy(mTransfG)
                    mTransf.GetTranslation(X, Y, Z)
                    Dim cPosition = New ICAOCommon.ICVector4d
                    cPosition.SetPosition(X, Y, Z)
                    Dim cCoord(0) As ICAOCommon.ICVector4d
                    cCoord(0) = cPosition
                    m_cHWEndPos.Add(cTShape.tsid, cCoord)
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Collects, depth first, the Ids of child elements of cIZElm that have at least one connector,
    ''' appends them to iElmID, and returns True if any was found at any depth. Callers pass
    ''' Nothing, which the first match replaces with a one-element array; a non-empty array is
    ''' extended, never cleared. An exception ends the walk of that level's children but keeps the
    ''' ids appended so far.
    ''' </summary>
    Private Function AreThereChildrenConnector(ByVal cIZElm As interop.ValvaVik.IZElement, ByRef iElmID() As Integer) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim elements As Object = cIZElm.GetChildren()

            For i As Integer = 0 To elements.length - 1
                Dim cIZElm2 As interop.ValvaVik.IZElement = elements(i)

                Dim cIZConnectorMgr As interop.ValvaVik.IZConnectorMgr = cIZElm2
                If cIZConnectorMgr.GetConnectorsCount > 0 Then
                    If iElmID Is Nothing Then
                        Array.Resize(iElmID, 1)
                        iElmID(0) = cIZElm2.Id
                    Else
                        Array.Resize(iElmID, iElmID.Length + 1)
                        iElmID(iElmID.Length - 1) = cIZElm2.Id
                    End If
                    bRes = True
                End If
                ' A child is appended before its own descendants, and a child with connectors is
                ' still searched when it is an assembly; children of any other type are not
                ' descended into.
                If cIZElm2.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    If AreThereChildrenConnector(cIZElm2, iElmID) Then bRes = True
                End If
            Next
        Catch ex As Exception

        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' With bDelete it only deletes. Otherwise, for each component, it updates existing wires and,
    ''' when allowed, creates one wire per connector pair. New wires are named after the active
    ''' configuration, which is how later calls and DeleteExistingLines find them.
    ''' </summary>
    Private Sub ElaborateLines(ByVal bSuppress As Boolean, ByVal bCreation As Boolean, ByVal bDelete As Boolean, ByVal bDashed As Boolean)
        If bDelete Then
            DeleteExistingLines()
        Else
            Dim cActiveConf As interop.ValvaVik.IZConfiguration = GetActiveConfig()
            ' Name given to every new wire and matched against existing wire shapes.
            Dim strComponentName As String = cActiveConf.Name

            For i As Integer = 0 To m_cHWComponents.Length - 1
                Dim cTShape As Object = m_cHWComponents(i)
                ' Compared with False below; a matching wire found under the chosen parent sets it
                ' to True.
                Dim bAlreadyExist As Object = False
                ' An existing wire named after the active configuration, where creation below puts
                ' it (under a group component, else under its parent), blocks creation and only
                ' takes the bSuppress state. A wire this call made for a sibling does not block.
                ' Wires of other configurations are left alone.
                Dim objWireParent As Object = cTShape
                If cTShape.instanceshape.type <> DordaTra.EyeShapeTypes.triGroupShape Then objWireParent = cTShape.parent
                If Not objWireParent.childshapes Is Nothing Then
                    Dim iTot As Integer = objWireParent.childshapes.count
                    ' Child shapes are indexed from 1 and walked from last to first.
                    For j As Integer = iTot To 1 Step -1
                        Try
                            Dim cTSgChild As Object = objWireParent.childshapes.item(j).instanceshape
                            If cTSgChild.components(DordaTra.EyeShapeComponentTypes.triWire).count > 0 Then
                                If cTSgChild.name = strComponentName Then
                                    cTSgChild.suppressed = bSuppress
                                    Dim iWireId As Integer = Utils.XformShapeToIZElement(cTSgChild).Id
                                    If m_c3DWires Is Nothing OrElse Not m_c3DWires.Any(Function(w) w.Id = iWireId) Then bAlreadyExist = True
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If

                ' Creation needs all three: no matching wire, bSuppress off and bCreation on. So
                ' bSuppress True only hides existing wires, and with bCreation False existing
                ' wires only receive the bSuppress state.
                If bAlreadyExist = False And Not bSuppress And bCreation Then
                    Dim objParentTShape = cTShape.parent
                    Dim dParent_x As Double, dParent_y As Double, dParent_z As Double, dHW_x As Double, dHW_y As Double, dHW_z As Double

                    ' Both the parent tsid and the component tsid must be in both dictionaries;
                    ' Item throws otherwise, and no Catch in this method surrounds these lines.
                    ' The movement of the parent origin between the two configurations is the
                    ' delta applied below.
                    Dim starPos() As ICAOCommon.ICVector4d = m_cHWStartPos.Item(cTShape.parent.tsid)
                    Dim endPos() As ICAOCommon.ICVector4d = m_cHWEndPos.Item(cTShape.parent.tsid)


                    ' Example: a parent origin at (0, 0, 0) in the default configuration and at
                    ' (0.1, 0, 0) in the active one gives a delta of (0.1, 0, 0).
                    Dim dDeltaX As Double = endPos(0).X - starPos(0).X
                    Dim dDeltaY As Double = endPos(0).Y - starPos(0).Y
                    Dim dDeltaZ As Double = endPos(0).Z - starPos(0).Z

                    Dim starPosSh() As ICAOCommon.ICVector4d = m_cHWStartPos.Item(cTShape.tsid)
                    Dim endPosSh() As ICAOCommon.ICVector4d = m_cHWEndPos.Item(cTShape.tsid)

                    ' Start and end arrays are paired by index; the end array must be at least as
                    ' long as the start array.
                    For j As Integer = 0 To starPosSh.Length - 1
                        Dim uStart As ICAOCommon.ICVector4d = starPosSh(j)
                        Dim uEnd As ICAOCommon.ICVector4d = endPosSh(j)

                        If uStart IsNot Nothing And uEnd IsNot Nothing Then

                            ' The start point is where the connector would be if it had only
                            ' followed its parent, and the end point is where it actually is.
                            ' Continuing the example, a start connector at (0, 0, 0.02) and an end
                            ' connector at (0.1, 0, 0.07) give a line from (0.1, 0, 0.02) to (0.1,
                            ' 0, 0.07) with a length of 0.05, so a part that moved only with its
                            ' parent gets no line.
                            dParent_x = uStart.X + dDeltaX
                            dParent_y = uStart.Y + dDeltaY
                            dParent_z = uStart.Z + dDeltaZ

                            dHW_x = uEnd.X
                            dHW_y = uEnd.Y
                            dHW_z = uEnd.Z

                            Dim vect As ZMathVector = New ZMathVector()
                            ' Built from the two points; its Length is used as the segment length,
                            ' and the dashes are moved along it.
                            vect.SetPositionFromPoints(dParent_x, dHW_x, dParent_y, dHW_y, dParent_z, dHW_z)


                            ' Segments of 0.0001 or shorter get no wire, which skips connectors
                            ' that did not move relative to their parent.
                            If vect.Length > 0.0001 Then
                                Try
                                    Dim sceneDoc As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
                                    ' Each connector pair gets its own wire element; an exception
                                    ' from here to the end of the Try skips only this connector's
                                    ' wire.
                                    Dim cWire As interop.ValvaVik.IZWire = sceneDoc.CreateWire()
                                    Dim cIZElm As interop.ValvaVik.IZElement = cWire

                                    cIZElm.Name = strComponentName

                                    If bDashed = False Then
                                        Dim mPosition1(2) As Double
                                        Dim mPosition2(2) As Double
                                        mPosition1(0) = dParent_x
                                        mPosition1(1) = dParent_y
                                        mPosition1(2) = dParent_z

                                        mPosition2(0) = dHW_x
                                        mPosition2(1) = dHW_y
                                        mPosition2(2) = dHW_z

                                        ' One straight segment from the shifted start point to the
                                        ' end point.
                                        cWire.CreateLine(mPosition1, mPosition2, 1)
                                    Else

                                        Dim dLength As Double = vect.Length

                                        If dLength > 0.0001 Then
                                            Dim dDashLen As Double = 0.004
                                            Dim dSpace As Double = 0.002

                                            ' Only whole dashes that fit in the length are drawn,
                                            ' and the loop runs 0 To dTotal. Example: a length of
                                            ' 0.05 plus one gap, divided by 0.006, is 8.67, which
                                            ' gives 8, so 8 dashes of 0.004 with gaps of 0.002
                                            ' are drawn, ending at 0.046.
                                            Dim dTotal As Integer = CInt(Math.Floor((dLength + dSpace) / (dDashLen + dSpace))) - 1

                                            ' Each pass draws one dash from the current point,
                                            ' then moves the current point by one dash and one
                                            ' gap, so dParent_x, dParent_y and dParent_z end at
                                            ' the start of the next dash. The dash index is passed
                                            ' as the third argument to CreateLine.
                                            For i2 As Integer = 0 To dTotal
                                                Dim vectNew As ZMathVector = New ZMathVector()

                                                vectNew.SetPosition(dParent_x, dParent_y, dParent_z)
                                                vectNew.MoveAlongVector(vect, dDashLen)
                                                Dim mPosition1(2) As Double
                                                Dim mPosition2(2) As Double
                                                mPosition1(0) = dParent_x
                                                mPosition1(1) = dParent_y
                                                mPosition1(2) = dParent_z

                                                mPosition2(0) = vectNew.X
                                                mPosition2(1) = vectNew.Y
                                                mPosition2(2) = vectNew.Z

                                                ' Dashes of zero length are not created.
                                                If calcDistance(mPosition1(0), mPosition1(1), mPosition1(2), mPosition2(0), mPosition2(1), mPosition2(2)) > 0 Then cWire.CreateLine(mPosition1, mPosition2, i2)

                                                vectNew.MoveAlongVector(vect, dSpace)

                                                dParent_x = vectNew.X
                                                dParent_y = vectNew.Y
                                                dParent_z = vectNew.Z
                                            Next
                                        End If

                                    End If

                                    Dim cIZElmScene As interop.ValvaVik.IZSceneElement = cIZElm
                                    Dim positionTr As interop.ValvaVik.ZMathMatrix = New interop.ValvaVik.ZMathMatrix

                                    cIZElmScene.SetPositionTransform(positionTr)

                                    ' The wire goes under the same parent the existence check
                                    ' above scanned: the component itself when it is a group
                                    ' shape, else its parent, so a later call finds it there.
                                    If cTShape.instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then
                                        Dim cIZElm2 As interop.ValvaVik.IZAssembly = Utils.XFormTShapeToIZElement(cTShape)
                                        cIZElm2.AddChild(cIZElm)
                                    Else
                                        Dim cIZElmAsm As interop.ValvaVik.IZAssembly = Utils.XFormTShapeToIZElement(cTShape.parent)
                                        cIZElmAsm.AddChild(cIZElm)
                                    End If

                                    ' Recorded so that later components under the same parent do
                                    ' not treat it as an existing wire, and so that
                                    ' SetVisibilityInConfig can suppress it.
                                    If m_c3DWires Is Nothing Then
                                        Array.Resize(m_c3DWires, 1)
                                        m_c3DWires(0) = cIZElm
                                    Else
                                        Array.Resize(m_c3DWires, m_c3DWires.Length + 1)
                                        m_c3DWires(m_c3DWires.Length - 1) = cIZElm
                                    End If

                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next

                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' Deletes wire shapes among the children of each component's parent and descends into group
    ''' shapes that are not wires. In the default configuration every wire is deleted; in any other,
    ''' only wires named after it. Several components can share one parent, so a parent may be
    ''' scanned more than once. A failure on one child is swallowed and the walk continues.
    ''' </summary>
    Private Sub DeleteExistingLines()
        Dim cUtils As New ICAOCommon.SceneUtils

        Dim cActiveConf As interop.ValvaVik.IZConfiguration = GetActiveConfig()
        ' Stays empty in the default configuration, which the overload below reads as delete every
        ' wire.
        Dim strConfigName As String = ""
        Dim bIsDefConfig As Boolean = cActiveConf.IsDefault
        If Not bIsDefConfig Then
            strConfigName = cActiveConf.Name
        End If
        For i As Integer = 0 To m_cHWComponents.Length - 1
            Dim cTShapeAssy As Object = m_cHWComponents(i).parent
            Dim iTot As Integer = cTShapeAssy.childshapes.count
            ' Walking from the last child to the first keeps the indexes of children not yet
            ' visited valid, even if a deletion removes a child from the collection.
            For j As Integer = iTot To 1 Step -1
                Try
                    Dim cTSubAssy As Object = cTShapeAssy.childshapes.item(j).instanceshape
                    If cTSubAssy.components(DordaTra.EyeShapeComponentTypes.triWire).count > 0 Then
                        If bIsDefConfig Then
                            cUtils.DeleteShape(cTSubAssy)
                        Else
                            If cTSubAssy.name = strConfigName Then
                                cUtils.DeleteShape(cTSubAssy)
                            End If
                        End If
                    Else
                        If cTShapeAssy.childshapes.item(j).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                            DeleteExistingLines(cTShapeAssy.childshapes.item(j), strConfigName)
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Next
    End Sub
    ''' <summary>
    ''' Recursive form for group shapes: an empty strConfName deletes every wire child, and any
    ''' other name deletes only wires with that name. It uses the same reverse walk and swallows
    ''' failures like the caller.
    ''' </summary>
    Private Sub DeleteExistingLines(ByVal objTShapeParent As Object, ByVal strConfName As String)
        Dim cUtils As New ICAOCommon.SceneUtils
        Dim iTot As Integer = objTShapeParent.childshapes.count
        For j As Integer = iTot To 1 Step -1
            Try
                Dim cTSubAssy As Object = objTShapeParent.childshapes.item(j).instanceshape
                If cTSubAssy.components(DordaTra.EyeShapeComponentTypes.triWire).count > 0 Then
                    If strConfName = "" Then
                        cUtils.DeleteShape(cTSubAssy)
                    Else
                        If cTSubAssy.name = strConfName Then
                            cUtils.DeleteShape(cTSubAssy)
                        End If
                    End If
                Else
                    If objTShapeParent.childshapes.item(j).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                        DeleteExistingLines(objTShapeParent.childshapes.item(j), strConfName)
                    End If
                End If
            Catch ex As Exception

            End Try
        Next

    End Sub
    ''' <summary>
    ''' Walks child shapes recursively. For each unsuppressed group shape whose first variable is
    ''' named "HWAssembly", it handles one wire per child shape, placed from the child's own
    ''' position data rather than from configuration positions. A child with a wire gets the
    ''' bSuppress state and, with bDelete, loses that wire; a child without one gets a new wire when
    ''' bCreation is on, bSuppress is off and its width is not zero.
    ''' </summary>
    Private Sub ElaborateExplosionLines(ByVal pChildShapes As Object, ByVal bSuppress As Boolean, ByVal bCreation As Boolean, ByVal bDelete As Boolean, ByVal bDashed As Boolean)
        Dim pTShape As Object
        Dim cUtils As New ICAOCommon.SceneUtils
        If Not pChildShapes Is Nothing Then
            For Each pTShape In pChildShapes
                ' Debug.Print runs only in builds with DEBUG defined.
                Debug.Print(pTShape.instanceshape.name)

                If pTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    If pTShape.instanceshape.suppressed = False Then
                        If pTShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                            Dim tVariable As Object = pTShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                            If tVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWAssembly" Then
                                Dim pNewParent As Object
                                pNewParent = pTShape

                                If pNewParent.instanceshape.suppressed = False Then
                                    Dim nTotChildren As Integer = pNewParent.ChildShapes.Count

                                    For i As Integer = 1 To nTotChildren

                                        Dim pHWTShape As Object = pNewParent.ChildShapes.item(i)
                                        Dim astart As Double, aEnd As Double, aWidth As Double

                                        ' Fills astart, aEnd and aWidth by reference; they become
                                        ' the X, Y and Z values of the line below.
                                        Utils.GetShapePosition(pHWTShape.InstanceShape, astart, aEnd, aWidth)

                                        Dim bAlreadyExist As Object = False

                                        ' Only the first wire child is considered; Exit For stops
                                        ' after it.
                                        For i2 As Integer = 1 To pHWTShape.childshapes.count
                                            Try
                                                Dim cTSgChild As Object = pHWTShape.childshapes.item(i2).instanceshape
                                                If cTSgChild.components(DordaTra.EyeShapeComponentTypes.triWire).count > 0 Then
                                                    cTSgChild.suppressed = bSuppress
                                                    If bDelete Then cUtils.DeleteShape(cTSgChild)
                                                    bAlreadyExist = True
                                                    Exit For
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        Next

                                        If bAlreadyExist = False And Not bSuppress And bCreation Then
                                            ' A width of zero would give a zero-length line, so no
                                            ' wire is created.
                                            If Not aWidth = 0.0 Then
                                                Try
                                                    Dim sceneDoc As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
                                                    Dim cWire As interop.ValvaVik.IZWire = sceneDoc.CreateWire()
                                                    Dim cIZElm As interop.ValvaVik.IZElement = cWire
                                                    Dim cIZElmAsm As interop.ValvaVik.IZAssembly = Utils.XFormTShapeToIZElement(pNewParent)
                                                    ' The wire is first attached under the element of
                                                    ' the tagged group shape.
                                                    cIZElmAsm.AddChild(cIZElm)

                                                    If Not bDashed Then
                                                        Dim mPosition1(2) As Double
                                                        Dim mPosition2(2) As Double
                                                        ' Each coordinate is divided by 1000; the line runs
                                                        ' along Z from 0 to aWidth at X = astart and Y =
                                                        ' aEnd.
                                                        mPosition1(0) = astart / 1000
                                                        mPosition1(1) = aEnd / 1000
                                                        mPosition1(2) = 0.0 / 1000
                                                        mPosition2(0) = astart / 1000
                                                        mPosition2(1) = aEnd / 1000
                                                        mPosition2(2) = aWidth / 1000
                                                        cWire.CreateLine(mPosition1, mPosition2, 1)
                                                    Else
                                                        Dim dDashLen As Integer = 4
                                                        Dim dSpace As Integer = 2

                                                        Dim dTotal As Integer

                                                        ' CInt rounds to the nearest integer, with halves
                                                        ' going to even, and the loop runs 0 To dTotal.
                                                        ' Example: aWidth 50 gives 50 / 6 = 8.33, so dTotal
                                                        ' is 8 and nine dashes of 4 are drawn starting at 0,
                                                        ' 6, up to 48, the last one reaching 52 before the
                                                        ' division by 1000.
                                                        dTotal = CInt(aWidth / (dDashLen + dSpace))

                                                        Dim dLength As Double = 0
                                                        For i2 As Integer = 0 To dTotal
                                                            Dim mPos1(2) As Double
                                                            Dim mPos2(2) As Double

                                                            mPos1(0) = (astart) / 1000
                                                            mPos1(1) = (aEnd) / 1000
                                                            mPos1(2) = (dLength) / 1000

                                                            mPos2(0) = (astart) / 1000
                                                            mPos2(1) = (aEnd) / 1000
                                                            mPos2(2) = (dLength + dDashLen) / 1000

                                                            cWire.CreateLine(mPos1, mPos2, 1)

                                                            dLength = dLength + dDashLen + dSpace
                                                        Next

                                                    End If

                                                    Dim cIZElmScene As interop.ValvaVik.IZSceneElement = cIZElm
                                                    Dim positionTr As interop.ValvaVik.ZMathMatrix = New interop.ValvaVik.ZMathMatrix

                                                    cIZElmScene.SetPositionTransform(positionTr)

                                                    ' When the child is itself a group shape, the same
                                                    ' wire element is also added under the child's
                                                    ' element.
                                                    If pHWTShape.instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then
                                                        cIZElmAsm = Utils.XFormTShapeToIZElement(pHWTShape)
                                                        cIZElmAsm.AddChild(cIZElm)
                                                    End If
                                                    If m_c3DWires Is Nothing Then
                                                        Array.Resize(m_c3DWires, 1)
                                                        m_c3DWires(0) = cIZElm
                                                    Else
                                                        Array.Resize(m_c3DWires, m_c3DWires.Length + 1)
                                                        m_c3DWires(m_c3DWires.Length - 1) = cIZElm
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' The recursion sits inside the unsuppressed check, so every unsuppressed
                        ' group shape is descended into, tagged or not, while suppressed group
                        ' shapes and their descendants are skipped entirely.
                        ElaborateExplosionLines(pTShape.ChildShapes, bSuppress, bCreation, bDelete, bDashed)
                    End If


                ElseIf pTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Recursively walks the child shapes of objTMainShape and appends components to
    ''' m_cHWComponents. For an unsuppressed group shape whose first variable is named "HWAssembly",
    ''' each child shape without a wire component is added, followed by the tree shapes of all its
    ''' descendant elements that have connectors. m_objPage must already be set, and a failure on
    ''' one child is swallowed.
    ''' </summary>
    Private Sub GetOKEHWELm(ByVal objTMainShape As Object)
        Dim objChildShapes As Object = objTMainShape.childshapes

        For Each objTShape As Object In objChildShapes
            Debug.Print(objTShape.instanceshape.name)

            If objTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape And objTShape.InstanceShape.suppressed = False Then
                If objTShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    Dim tVariable As Object = objTShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                    If tVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWAssembly" Then
                        Dim pNewParent As Object
                        pNewParent = objTShape
                        Dim nTotChildren As Integer = pNewParent.ChildShapes.Count
                        For i As Integer = 1 To nTotChildren
                            Try
                                Dim pHWTShape As Object = pNewParent.ChildShapes.item(i)
                                Dim pHWElm As Object = pHWTShape.InstanceShape
                                ' Skipping wire shapes keeps previously created lines out of the
                                ' component list.
                                If pHWElm.components(DordaTra.EyeShapeComponentTypes.triWire).count > 0 Then Continue For
                                If m_cHWComponents Is Nothing Then
                                    Array.Resize(m_cHWComponents, 1)
                                    m_cHWComponents(0) = pHWTShape
                                Else
                                    Array.Resize(m_cHWComponents, m_cHWComponents.Length + 1)
                                    m_cHWComponents(m_cHWComponents.Length - 1) = pHWTShape
                                End If

                                Dim cIZHWElm As interop.ValvaVik.IZElement = Utils.XFormTShapeToIZElement(pHWTShape)
                                Dim iActIZElmID() As Integer = Nothing
                                If AreThereChildrenConnector(cIZHWElm, iActIZElmID) Then
                                    For i2 As Integer = 0 To iActIZElmID.Length - 1
                                        ' Element Ids from AreThereChildrenConnector are turned
                                        ' back into tree shapes through the first child of the
                                        ' page's shape, so these descendants also get positions
                                        ' and lines of their own.
                                        Dim cHWELm1 As Object = m_objPage.shape.childshapes.item(1).LookupTreeShape(iActIZElmID(i2))
                                        If m_cHWComponents Is Nothing Then
                                            Array.Resize(m_cHWComponents, 1)
                                            m_cHWComponents(0) = cHWELm1
                                        Else
                                            Array.Resize(m_cHWComponents, m_cHWComponents.Length + 1)
                                            m_cHWComponents(m_cHWComponents.Length - 1) = cHWELm1
                                        End If
                                    Next
                                End If

                            Catch ex As Exception

                            End Try
                        Next


                    End If
                End If
            End If
            ' Runs for every child regardless of the tests above, so nested tagged groups are
            ' found too, including inside a tagged group whose children were just collected.
            GetOKEHWELm(objTShape)
        Next

    End Sub
    ''' <summary>
    ''' Recursively appends every shape whose first variable is named "HWComponent" to
    ''' m_cHWComponents, looking into group shapes only. It writes to the same list as GetOKEHWELm.
    ''' </summary>
    Private Sub GetHWElements(ByVal objTHWMainSHape As Object)
        Dim objChildShapes As Object = objTHWMainSHape.childshapes

        For Each objTShape As Object In objChildShapes
            Debug.Print(objTShape.instanceshape.name)

            If objTShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim tVariable As Object = objTShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                If tVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent" Then
                    If m_cHWComponents Is Nothing Then
                        Array.Resize(m_cHWComponents, 1)
                        m_cHWComponents(0) = objTShape
                    Else
                        Array.Resize(m_cHWComponents, m_cHWComponents.Length + 1)
                        m_cHWComponents(m_cHWComponents.Length - 1) = objTShape
                    End If
                End If
            End If
            If objTShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                GetHWElements(objTShape)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Acts only when the active configuration is not the default. It activates the default
    ''' configuration, suppresses each wire made in this call, and activates the original
    ''' configuration again, so the suppression is applied while the default configuration is
    ''' active. The wire list is cleared in every case.
    ''' </summary>
    Private Sub SetVisibilityInConfig()
        Dim cActiveConf As interop.ValvaVik.IZConfiguration = GetActiveConfig()

        If Not cActiveConf.IsDefault Then

            Dim sceneDoc As interop.ValvaVik.IZSceneDoc = m_cIZBaseApp.ActiveDoc
            Dim cIZConfigurationMgr As interop.ValvaVik.IZConfigurationMgr = sceneDoc.ConfigurationMgr
            Dim startConfig As interop.ValvaVik.IZConfiguration = cIZConfigurationMgr.DefaultConfiguration
            startConfig.Activate(True)

            For i As Integer = 0 To m_c3DWires.Length - 1
                Dim cIZElm As interop.ValvaVik.IZElement = m_c3DWires(i)
                cIZElm.SetSuppressState(True)
            Next

            cActiveConf.Activate(True)

        End If
        m_c3DWires = Nothing

    End Sub
    ''' <summary>
    ''' Returns the active configuration of the current scene document, or Nothing when any step
    ''' throws, for example when the active document cannot be used as a scene document.
    ''' </summary>
    Private Function GetActiveConfig() As interop.ValvaVik.IZConfiguration
        Dim cConfig As interop.ValvaVik.IZConfiguration = Nothing
        Try
            Dim cIZDoc As interop.ValvaVik.IZDoc = m_cIZBaseApp.ActiveDoc
            Dim cIZSceneDoc As interop.ValvaVik.IZSceneDoc = cIZDoc
            Dim cConfMgr As interop.ValvaVik.IZConfigurationMgr = cIZSceneDoc.ConfigurationMgr
            Dim cActiveConfig As interop.ValvaVik.IZConfiguration = cConfMgr.ActiveConfiguration
            cConfig = cActiveConfig
        Catch ex As Exception

        End Try
        Return cConfig
    End Function
    ''' <summary>
    ''' Euclidean distance between two 3D points. Example: (0, 0, 0) and (3, 4, 0) give the square
    ''' root of 9 + 16 + 0, which is 5. The dash loop uses it only to test for a nonzero length.
    ''' </summary>
    Private Function calcDistance(ByVal dx1 As Double, ByVal dy1 As Double, ByVal dz1 As Double, ByVal dx2 As Double, ByVal dy2 As Double, ByVal dz2 As Double) As Double
        Dim dx As Double = dx1 - dx2
        Dim dy As Double = dy1 - dy2
        Dim dz As Double = dz1 - dz2
        Return Math.Sqrt(Math.Pow(dx, 2) + Math.Pow(dy, 2) + Math.Pow(dz, 2))
    End Function
End Class
