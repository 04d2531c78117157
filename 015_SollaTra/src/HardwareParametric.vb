' Adds placement behaviour to a hardware shape and, when the shape is dropped into a cabinet,
' binds its position and length to the panels around the drop point with formulas.
' OnDragDropAddBehaviorToHW installs behaviour and add-on components that carry CLASS_ID, so the
' shape's double-click, drop and post-update events reach DblClick, DropHook and PostUpdate.
' DropHook calls GetHollowSpace, which sets m_objCabinetAssembly and fills the vertical and
' horizontal panel lists using getClosedPart and GetListOfPanels. PlaceParametricHW then fills the
' four m_objPart fields, moves the shape into the cabinet and calls ElaborateHW to write the
' formulas. With Shift held, OnTimedEvent later reads the same fields to apply drills, so those
' fields must still hold the last placement when the timer fires.
Imports interop.ValvaVik
Imports DordaTra
Imports ICAOCommon

''' <summary>
''' The GUID here and CLASS_ID hold the same value, and SetBehaviorToElement writes CLASS_ID into
''' the shape's add-on component, so the two must be changed together.
''' </summary>
<System.Runtime.InteropServices.Guid("33A11B63-8DAD-431B-9907-078207A1E2C0")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.ProgId("SollaTra.HardwareParametric")> _
Public Class HardwareParametric

    ''' <summary>
    ''' The class GUID in braces, written into each shape's add-on component so that shape's events
    ''' come back to this class.
    ''' </summary>
    Private Const CLASS_ID As String = "{33A11B63-8DAD-431B-9907-078207A1E2C0}"

    ''' <summary>
    ''' The page that was active at the last drop or double-click; PlaceParametricHW and ElaborateHW
    ''' refresh it and clear its selection.
    ''' </summary>
    Private m_objPage As Object
    Private m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' Tree-shape of the dropped hardware. DropHook sets it, PlaceParametricHW replaces it after
    ''' the shape is re-parented, and ElaborateHW and OnTimedEvent read it.
    ''' </summary>
    Private m_objTShapeHW As Object
    ''' <summary>
    ''' Instance shape of the cabinet that holds the hit panel. GetHollowSpace sets it, and
    ''' getPartTop, getPartBottom, getPartLeft, getPartRight and OnTimedEvent depend on it.
    ''' </summary>
    Private m_objCabinetAssembly As Object

    ''' <summary>
    ''' Panels next to the placed hardware. Any of them may be Nothing, and PlaceParametricHW never
    ''' keeps the same panel as both left and right, or as both bottom and top.
    ''' </summary>
    Private m_objPartLeft As Object
    Private m_objPartRight As Object
    Private m_objPartTop As Object
    Private m_objPartBottom As Object

    ''' <summary>
    ''' Parent-relative system names of the four panels, used inside ElaborateHW's formulas; each is
    ''' an empty string when its panel is Nothing.
    ''' </summary>
    Private m_strSysNameTop As String
    Private m_strSysNameBottom As String
    Private m_strSysNameLeft As String
    Private m_strSysNameRight As String

    'Called when object is dropped from spreadsheet
    Public Sub OnDragDropAddBehaviorToHW(ByVal pDragDropHook As Object)
        ' Result of the license check; placement continues only when it is True.
        Dim bret As Boolean
        'Check OEM
        If (My.Computer.FileSystem.FileExists(Utils.GetAppFolder() & "\JalsarioEng.lic")) Then
            Dim OikLic As New JalsarioMain.JalsarioLic()
            Dim RefDate As Long = 0
            Dim ExpiryDate As Long = 0

            OikLic.SilentMode = False

            ' The verify call returns one value and fills ExpiryDate by reference; the check
            ' passes only when their difference equals the fixed constant below.
            RefDate = OikLic.verifyGARDENIALicense(Utils.GetAppFolder() & "\JalsarioEng.lic", "", ExpiryDate)

            'result must be equal to 90929500
            If RefDate - ExpiryDate <> 90929500 Then
                bret = False
            Else
                bret = True
            End If
            OikLic = Nothing

            ' On a failed check the user gets an error box and the shape receives no behaviour.
            If bret = False Then
                Call MessageBox.Show("LicenseFile is not valid !" & vbCrLf & "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        'End Check OEM

        Dim vntObjHit As Object = Nothing

        ' A selected tree shape takes precedence over the hit element; the host's collection is
        ' indexed from 1, so Item(1) is the first selected item.
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
            vntObjHit = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Item(1)
        End If
        If vntObjHit Is Nothing Then
            ' The hit part is used only when the drop has a non-empty shape path.
            If pDragDropHook.ShapePath.Count > 0 Then vntObjHit = pDragDropHook.HitElement.Part(True)
        End If
        If vntObjHit IsNot Nothing Then
            ' Only shapes that already define an HWLength parameter get the behaviour, because
            ' ElaborateHW later drives that parameter with a formula.
            If ParamUtils.DoesParameterExist(vntObjHit.instanceshape, "HWLength") Then
                Call Me.SetBehaviorToElement(vntObjHit.instanceshape)
            Else
                Call MessageBox.Show(My.Resources.SN_HWNOPARAMS, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
    'Called by HWAssembly Custom Component when double-clicked
    Public Sub DblClick(ByVal objShape As Object, ByVal lx As Long, ByVal ly As Long)
        'Check OEM
        Dim bret As Boolean
        ' Same license gate as in OnDragDropAddBehaviorToHW: a missing file exits silently, and a
        ' failed check shows an error and exits.
        If (My.Computer.FileSystem.FileExists(Utils.GetAppFolder() & "\JalsarioEng.lic")) Then
            Dim OikLic As New JalsarioMain.JalsarioLic()
            Dim RefDate As Long = 0
            Dim ExpiryDate As Long = 0

            OikLic.SilentMode = False

            RefDate = OikLic.verifyGARDENIALicense(Utils.GetAppFolder() & "\JalsarioEng.lic", "", ExpiryDate)

            'result must be equal to 90929500
            If RefDate - ExpiryDate <> 90929500 Then
                bret = False
            Else
                bret = True
            End If
            OikLic = Nothing

            If bret = False Then
                Call MessageBox.Show("LicenseFile is not valid !" & vbCrLf & "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        'End Check OEM

        m_objPage = objShape.application.activepage
        Dim cZBaseApp As Object

        Dim lWindowHandle As Long
        Dim oWin As Win32HWNDWrapper

        ' The application window handle is wrapped so the dialog can be shown as owned by the host
        ' window.
        cZBaseApp = objShape.application

        lWindowHandle = cZBaseApp.hwnd

        oWin = New Win32HWNDWrapper(lWindowHandle)
        If cZBaseApp IsNot Nothing Then
            Dim oDlg As New dlgHWParamPos
            ' Assign a reference object for the D.U. Network
            oDlg.HWShape = objShape
            ' Show with an owner opens the dialog modelessly on top of the host window; the dialog
            ' works on the shape through HWShape.
            oDlg.Show(oWin)
        End If
    End Sub
    'PostUpdate procedure intercepts the update of shape (User defined name)
    Public Sub PostUpdate(ByVal objShape As Object)
        'Shape Name (always starting from sizeboxname)
        Dim strName As String = objShape.name
        ' Names take the form "prefix L=value". Cutting at iIndex - 1 also drops the "L" that was
        ' appended last time. For example, "Hinge L=350" has "=" at 7, Substring(0, 6) gives
        ' "Hinge ", and the result becomes "Hinge L=412.5", so repeated updates don't pile up
        ' suffixes.
        Dim iIndex As Integer = strName.IndexOf("=")
        ' With no "=" IndexOf returns -1, and with "=" first it returns 0; in both cases the name
        ' is kept whole and the suffix is appended to it.
        If iIndex > 0 Then
            strName = strName.Substring(0, iIndex - 1)
        End If
        ' dValue is filled by reference with the current HWLength, which ElaborateHW drives from
        ' the clear width between the side panels.
        Dim dValue As Double = 0
        'Value shown is depending on Shape Parameter Unit
        ParamUtils.GetParamInShape(objShape, "HWLength", dValue, "")
        ' Rounded to two decimals, so 412.456 shows as 412.46; CStr formats with the current
        ' culture's decimal separator.
        strName = strName & "L" & "=" & CStr(Math.Round(dValue, 2))
        objShape.name = strName

        ' The element may be Nothing when the shape has no element counterpart; the BOM
        ' description is then left as it is.
        Dim vntObjIzel As IZElement = Utils.XformShapeToIZElement(objShape)
        If vntObjIzel IsNot Nothing Then
            ' The cast to IZAssembly, or the description access, may throw for elements that
            ' aren't assemblies; the Catch swallows it, so the shape name is updated while the BOM
            ' description keeps its old text.
            Try
                Dim oIZAssembly As interop.ValvaVik.IZAssembly = vntObjIzel
                'Shape Description in BOM Attribute 
                Dim strDescription As String = oIZAssembly.BOMDescription
                'Value shown is depending on Shape Parameter Unit
                iIndex = strDescription.IndexOf("=")
                ' Same trimming as for the shape name, so the BOM description ends with exactly
                ' one "L=value".
                If iIndex > 0 Then
                    strDescription = strDescription.Substring(0, iIndex - 1)
                End If
                strDescription = strDescription & "L" & "=" & CStr(Math.Round(dValue, 2))
                oIZAssembly.BOMDescription = strDescription
            Catch ex As Exception
            End Try
        End If
    End Sub
    'DropHook procedure intercepts the dropping of shape (User defined name)
    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)
        ' The page and the other fields below are shared with PlaceParametricHW, ElaborateHW and
        ' OnTimedEvent, which run later in this drop.
        m_objPage = pDragDropHook.application.activepage
        m_cIZBaseApp = pDragDropHook.page.application
        ' Shift and right-button states are read here, before placement, and decide afterwards
        ' whether drilling is scheduled and whether the dialog opens.
        Dim bShift As Boolean = pDragDropHook.ShiftPressed
        Dim bRightButt As Boolean = pDragDropHook.RightButtonDown
        m_objTShapeHW = Utils.XFormShapeToTreeShape(m_objPage, objShape)

        ' Dropping onto nothing removes the new shape without a message.
        If pDragDropHook.HitElement IsNot Nothing Then
            Dim cArrVert As New ArrayList
            Dim cArrHor As New ArrayList
            ' Placement needs exactly two horizontal and two vertical entries, and both vertical
            ' entries must be non-Nothing; horizontal entries may be Nothing, and ElaborateHW then
            ' leaves that panel's name empty.
            Dim bToDelete As Boolean = True
            ' When GetHollowSpace returns False, nothing further happens here: the shape is
            ' neither placed nor deleted, and no message appears.
            If GetHollowSpace(pDragDropHook, cArrVert, cArrHor) Then
                If cArrHor.Count = 2 Then
                    If cArrVert.Count = 2 Then
                        If Not cArrVert.Item(0) Is Nothing And Not cArrVert.Item(1) Is Nothing Then
                            bToDelete = False
                        End If
                    End If
                End If
                If Not bToDelete Then
                    'Updating Shape Parameters and Variables from DB
                    'Drilling is Managed in TimedEvent
                    Call GetData(objShape)

                    If PlaceParametricHW(objShape, cArrVert, cArrHor) Then
                        If bShift Then
                            ' With Shift held, drilling runs 150 ms later on the timer's first
                            ' Tick, after placement has updated the shape; OnTimedEvent turns the
                            ' timer off so it runs only once.
                            Dim timer1 As New Timer
                            AddHandler timer1.Tick, AddressOf OnTimedEvent
                            timer1.Interval = 150
                            timer1.Enabled = True
                        End If
                        'Call Methods Click in shape
                        If bRightButt Then
                            Dim vntObjApp As Object = objShape.application

                            Dim lWindowHandle As Long
                            Dim oWin As Win32HWNDWrapper

                            lWindowHandle = vntObjApp.hwnd
                            oWin = New Win32HWNDWrapper(lWindowHandle)

                            If vntObjApp IsNot Nothing Then
                                Dim oDlg As New dlgHWParamPos
                                ' Assign a reference object for the D.U. Network
                                oDlg.HWShape = objShape
                                oDlg.Show(oWin)
                            End If
                        End If
                    End If
                Else
                    ' A hit without a closed set of panels deletes the dropped shape and warns the
                    ' user.
                    Me.DeleteShape(objShape)
                    Call MessageBox.Show(My.Resources.SN_BADSELECTION_FORPLACEMENT, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Else
            Me.DeleteShape(objShape)
            Exit Sub
        End If
    End Sub
    'Timed Event triggered by Timer (Drilling)
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        ' The timer is disabled first so the drills are applied once and not on every following
        ' tick.
        Dim myTimer As Timer = CType(source, Timer)
        'Stop Timer
        myTimer.Enabled = False
        'How to use an universal autodrill
        Dim oAutoDrill As New GARDENIADrill.Drill
        'Application of drills
        Dim strCabPath As String = Utils.GetShapeFullPathSystemID(m_objCabinetAssembly)
        'Left part
        Dim objShpCmp As Object = Utils.XFormShapeToTreeShape(m_objPartLeft)
        If objShpCmp IsNot Nothing Then
            ' apply Drill Library
            oAutoDrill.ApplyDrills(objShpCmp, m_objTShapeHW, strCabPath)
        End If
        'Right part
        objShpCmp = Utils.XFormShapeToTreeShape(m_objPartRight)
        If objShpCmp IsNot Nothing Then
            ' apply Drill Library
            oAutoDrill.ApplyDrills(objShpCmp, m_objTShapeHW, strCabPath)
        End If
        'Top Part
        objShpCmp = Utils.XFormShapeToTreeShape(m_objPartTop)
        If objShpCmp IsNot Nothing Then
            ' apply Drill Library
            oAutoDrill.ApplyDrills(objShpCmp, m_objTShapeHW, strCabPath)
        End If
    End Sub
    'Placement between panels (Parametric)
    Public Function PlaceParametricHW(ByVal objAssPanel As Object, ByVal cArrVPanels As ArrayList, ByVal cArrHPanels As ArrayList) As Boolean
        ' Any exception during placement, including one from ElaborateHW's callers, ends in a
        ' False return without a message.
        Try
            'Manage particular cases
            If cArrVPanels Is Nothing And cArrHPanels Is Nothing Then
                'Assigning adjacent panels
                'Case of HW added from Control Panel (Vertical Panels not evaluate)
                '"Top"        as Panel Top
                '"Bottom"     as Panel Bottom
                '"Left"       as Panel Shape LeftPanel
                m_objPartTop = getPartTop()
                m_objPartBottom = getPartBottom()
                m_objPartLeft = getPartLeft()
                m_objPartRight = getPartRight()
                ' With a single vertical panel, getPartLeft and getPartRight can return the same
                ' object, and it is then kept only as the left panel; the same rule keeps a lone
                ' horizontal panel only as the bottom.
                If m_objPartLeft Is m_objPartRight Then m_objPartRight = Nothing
                If m_objPartBottom Is m_objPartTop Then m_objPartTop = Nothing
            Else
                ' When both lists are empty, the extreme panels are taken here, and the count
                ' checks below fill the same sides again from the same lookups.
                If cArrVPanels.Count = 0 And cArrHPanels.Count = 0 Then
                    m_objPartTop = getPartTop()
                    m_objPartBottom = getPartBottom()
                    m_objPartLeft = getPartLeft()
                    m_objPartRight = getPartRight()
                    If m_objPartLeft Is m_objPartRight Then m_objPartRight = Nothing
                    If m_objPartBottom Is m_objPartTop Then m_objPartTop = Nothing
                End If

                'Case of HW added from Door or Drawer or other special MultiHWCase
                If cArrVPanels.Count = 0 Then
                    m_objPartLeft = getPartLeft()
                    m_objPartRight = getPartRight()
                    If m_objPartLeft Is m_objPartRight Then m_objPartRight = Nothing
                ElseIf cArrVPanels.Count = 1 Then
                    'Assign Panel to Left 
                    m_objPartLeft = cArrVPanels(0)
                    m_objPartRight = getPartRight()
                    ' When the one given panel is also the rightmost, its X is compared with its
                    ' own thickness S to choose a side. For example, a panel at X 582 with S 18
                    ' becomes the right panel, and one at X 0 becomes the left.
                    If m_objPartLeft Is m_objPartRight Then
                        'Evaluate depth
                        Dim dShapePosX As Double
                        dShapePosX = Utils.GetShapePositionX(m_objPartLeft)
                        If dShapePosX > Utils.GetPanelValue_S(m_objPartLeft) Then
                            'Assign Panel to Right 
                            m_objPartLeft = Nothing
                        Else
                            'Assign Panel to Left 
                            m_objPartRight = Nothing
                        End If
                    End If
                ElseIf cArrVPanels.Count = 2 Then
                    'Assign Panel to Left 
                    m_objPartLeft = cArrVPanels(0)
                    m_objPartRight = cArrVPanels(1)
                    If m_objPartLeft Is m_objPartRight Then m_objPartRight = Nothing
                End If

                'Case of HW added from Door or Drawer or other special MultiHWCase
                If cArrHPanels.Count = 0 Then
                    m_objPartBottom = getPartBottom()
                    m_objPartTop = getPartTop()
                    If m_objPartBottom Is m_objPartTop Then m_objPartTop = Nothing
                ElseIf cArrHPanels.Count = 1 Then
                    'Assign Panel to Bottom 
                    m_objPartBottom = cArrHPanels(0)
                    m_objPartTop = getPartTop()
                    If m_objPartBottom Is m_objPartTop Then m_objPartTop = Nothing
                ElseIf cArrHPanels.Count = 2 Then
                    'Assign Panels to Bottom and Top
                    m_objPartBottom = cArrHPanels(0)
                    m_objPartTop = cArrHPanels(1)
                    If m_objPartBottom Is m_objPartTop Then m_objPartTop = Nothing
                End If
            End If

            'Going to modify the Assembly
            Dim objAss As interop.ValvaVik.IZAssembly = Utils.XformShapeToIZElement(m_objCabinetAssembly)

            Dim objIZShp As IZElement = Utils.XFormTShapeToIZElement(m_objTShapeHW)
            'Adding shape to Assembly
            objAss.AddChild(objIZShp)
            'Update treeshape object
            m_objTShapeHW = Utils.XformIZElementToTShape(m_objPage, objIZShp)
            'Elaborating shape
            If Not ElaborateHW() Then
                Return False
            End If
            'UPDATE
            m_objTShapeHW.instanceshape.update()
            m_objPage.ClearSelectedItems()
            m_objPage.update()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    'Modification of shape properties
    Private Function ElaborateHW() As Boolean
        Try
            'Sistemazione formule
            If Not m_objPartTop Is Nothing Then
                ' System names are taken relative to the cabinet, because each formula starts at
                ' "Parent\".
                m_strSysNameTop = Utils.GetShapePathSystemName(m_objPartTop)
            Else
                m_strSysNameTop = ""
            End If
            If Not m_objPartBottom Is Nothing Then
                m_strSysNameBottom = Utils.GetShapePathSystemName(m_objPartBottom)
            Else
                m_strSysNameBottom = ""
            End If
            If Not m_objPartLeft Is Nothing Then
                m_strSysNameLeft = Utils.GetShapePathSystemName(m_objPartLeft)
            Else
                m_strSysNameLeft = ""
            End If
            If Not m_objPartRight Is Nothing Then
                m_strSysNameRight = Utils.GetShapePathSystemName(m_objPartRight)
            Else
                m_strSysNameRight = ""
            End If

            'ROTATION
            'Cover is already oriented
            Utils.SetShapeRotation(m_objTShapeHW.instanceshape, 0, 1, 0, 90)

            'EXPRESSION
            'Position

            'Position and length formulas
            Dim sFormulae As String = "Parent\" & m_strSysNameLeft & "\Position\X" & " + " & "Parent\" & m_strSysNameLeft & "\Shape1\Params\S"
            ' Y is the left panel's Y plus half its H, which is the middle of that panel, shifted
            ' by the shape's own OffsetY parameter.
            Dim sFormulaeY As String = "Parent\" & m_strSysNameLeft & "\Position\Y" & " + " & "Parent\" & m_strSysNameLeft & "\Shape1\Params\H" & " / 2" & " + " & "OffsetY"
            ' Z sits just under the top panel, at its Z minus its thickness S minus OffsetZ. For
            ' example, a top at Z 720 with S 18 and OffsetZ 0 gives Z 702.
            Dim sFormulaeZ As String = "Parent\" & m_strSysNameTop & "\Position\Z" & " - " & "Parent\" & m_strSysNameTop & "\Shape1\Params\S" & " - " & "OffsetZ"

            ' The length is the clear width between the side panels: right X minus left X minus
            ' the left thickness. For example, 582 - 0 - 18 gives 564.
            Dim sFormulaDepth As String = "Parent\" & m_strSysNameRight & "\Position\X" & " - " & "Parent\" & m_strSysNameLeft & "\Position\X" & " - " & "Parent\" & m_strSysNameLeft & "\Shape1\Params\S"

            'Ricerca delle componenti Position del Frontale
            Utils.SetShapeExpressionPositionX(m_objTShapeHW.instanceshape, sFormulae)
            Utils.SetShapeExpressionPositionY(m_objTShapeHW.instanceshape, sFormulaeY)
            Utils.SetShapeExpressionPositionZ(m_objTShapeHW.instanceshape, sFormulaeZ)

            'LENGTH
            ParamUtils.SetLengthParamInShape(m_objTShapeHW.instanceshape, "HWLength", 0, sFormulaDepth)

            'VAR/NUM/BOOL/TEXT
            'Variables and Associated DB data 
            SetData(m_objTShapeHW.instanceshape)

            m_objPage.update()

            Return True
        Catch ex As Exception
            ' Exit Function inside the Catch returns the default False, which PlaceParametricHW
            ' passes on as a failed placement.
            Exit Function
        End Try
    End Function
    'Setting Variables and Associated DB data 
    Private Sub SetData(ByVal objHWShape As Object)
        Dim objVar As Object
        ' The first variable component is reused when one exists, so repeated calls overwrite the
        ' same four values instead of adding components.
        If objHWShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objVar = objHWShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Else
            objVar = objHWShape.Components(EyeShapeComponentTypes.triVariable).Add
        End If
        ' The first two names mark the shape as one this class handles; GetData checks exactly
        ' these two before rewriting the others.
        objVar.Variable(EyeVariableComponentVariables.triName, 0).Value = "JalsarioEng"
        objVar.Variable(EyeVariableComponentVariables.triName, 1).Value = "HWAssembly"
        objVar.Variable(EyeVariableComponentVariables.triName, 2).Value = "2021"
        objVar.Variable(EyeVariableComponentVariables.triNumber, 1).Value = 0
    End Sub
    'Getting Variables and Associated DB data 
    Private Sub GetData(ByVal objHWShape As Object)
        ' Shapes without a variable component, or whose first two names differ, are left
        ' untouched.
        If objHWShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVar As Object = objHWShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If objVar.Variable(EyeVariableComponentVariables.triName, 0).Value = "JalsarioEng" And objVar.Variable(EyeVariableComponentVariables.triName, 1).Value = "HWAssembly" Then
                ' Writes the same values SetData uses, so a previously stamped shape is brought up
                ' to the current values.
                objVar.Variable(EyeVariableComponentVariables.triName, 2).Value = "2021"
                objVar.Variable(EyeVariableComponentVariables.triNumber, 1).Value = 0
            End If
        End If
    End Sub
    'Setting BehaviorComponent and AddOnComponent and Class ID
    Private Sub SetBehaviorToElement(ByVal objHWShape As Object)
        Dim objBeh As Object
        ' Reuses the first behaviour component when present, so running this again doesn't stack
        ' components.
        If objHWShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBeh = objHWShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBeh = objHWShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        ' Double-click, drop and post-update are routed to the add-on, which is how DblClick,
        ' DropHook and PostUpdate come to be called for this shape.
        objBeh.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objBeh.Variable(EyeBehaviorComponentVariables.triDropEvent).Value = EyeEventActions.triExecuteAddOn
        objBeh.Variable(EyeBehaviorComponentVariables.triPostUpdateEvent).Value = EyeEventActions.triExecuteAddOn

        Dim objAddOn As Object
        If objHWShape.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            objAddOn = objHWShape.Components(EyeShapeComponentTypes.triAddOn).Add
        Else
            objAddOn = objHWShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If
        ' Ties the add-on component to this class through the same GUID as the class attribute.
        objAddOn.Variable(EyeAddOnComponentVariables.triClassID).Value = CLASS_ID

        ' OffsetY and OffsetZ are created at 0 with no formula, and ElaborateHW's Y and Z formulas
        ' refer to them, so they must exist before placement.
        ParamUtils.SetLengthParamInShape(objHWShape, "OffsetY", 0, "")
        ParamUtils.SetLengthParamInShape(objHWShape, "OffsetZ", 0, "")
        Call SetData(objHWShape)
    End Sub
    'Shape Delete
    Private Sub DeleteShape(ByVal objShape As Object)
        ' Deletion is left to the shared scene helper.
        Dim scnUtils As New ICAOCommon.SceneUtils
        scnUtils.DeleteShape(objShape)
    End Sub
    'Cover HW require 2 points and 2 normals direction (work only in Vertical direction) called from call back spreadsheet
    Public Function GetHollowSpace(ByVal pDragDropHook As Object, ByVal cArrVert As ArrayList, ByVal cArrHor As ArrayList) As Boolean
        ' Without a hit element there is no point to start from, so the lists stay unchanged and
        ' the result is False.
        If pDragDropHook.HitElement IsNot Nothing Then
            'Assembling vector to translate starting point and direction
            Dim pPointPicked1 As Object = New ICVector4d
            ' The hit point and normal are read at index ShapePath.Count, the deepest level of the
            ' hit path.
            pPointPicked1.SetPosition(pDragDropHook.HitPointX(pDragDropHook.ShapePath.Count), pDragDropHook.HitPointY(pDragDropHook.ShapePath.Count), pDragDropHook.HitPointZ(pDragDropHook.ShapePath.Count))
            Dim pVecDirect1 As New ICVector4d
            pVecDirect1.SetPosition(pDragDropHook.HitPointX(pDragDropHook.ShapePath.Count - 1), pDragDropHook.HitPointY(pDragDropHook.ShapePath.Count - 1), pDragDropHook.HitPointZ(pDragDropHook.ShapePath.Count - 1))
            Dim pNormal As New ICVector4d
            pNormal.SetPosition(pDragDropHook.HitNormalX(pDragDropHook.ShapePath.Count), pDragDropHook.HitNormalY(pDragDropHook.ShapePath.Count), pDragDropHook.HitNormalZ(pDragDropHook.ShapePath.Count))

            ' Normalized so the later transform and one-decimal rounding compare a unit direction.
            pNormal.Normalize()
            ' The hit part, which becomes the reference panel for the search.
            Dim objTShpPnl As Object = pDragDropHook.HitElement.Part(True)

            'Evaluating
            Return GetHollowSpace(pPointPicked1, pNormal, objTShpPnl, cArrVert, cArrHor)
        Else
            Return False
        End If
    End Function
    'Cover HW require 2 points and 2 normals direction called from new behavior
    Public Function GetHollowSpace(ByVal cPointPicked As ICVector4d, ByVal cVecDir As ICVector4d, ByVal objTShapePart As Object, ByVal cArrVert As ArrayList, ByVal cArrHor As ArrayList) As Boolean
        ' Stays False unless the cabinet is found and at least one list ends up with exactly two
        ' entries.
        GetHollowSpace = False

        Dim dPntX, dPntY, dPntZ As Double

        ' When the hit part belongs to no cabinet, the result is False and m_objCabinetAssembly
        ' keeps its previous value.
        Dim objIZCabAss As Object = Utils.GetTShapeCabinetAssembly(objTShapePart, False)

        If objIZCabAss IsNot Nothing Then
            ' Sets the shared cabinet that PlaceParametricHW, the getPart functions and
            ' OnTimedEvent use later.
            Me.m_objCabinetAssembly = objIZCabAss.instanceshape

            'Get shape information reading it's sizebox
            Dim v1 As Object = New ICVector4d
            Dim v2 As Object = New ICVector4d
            ' The matrix maps the origin and +Z onto the picked point and normal, so transforming
            ' +Z later yields the normal and the translation yields the point.
            v1.SetPosition(0, 0, 0)
            v2.SetPosition(0, 0, 1)

            Dim MxSW As New ICMatrix4d
            MxSW.SetRotationFromPtAndVecToPtAndVec(v1, v2, cPointPicked, cVecDir)

            Dim dmx As ICAOCommon.ICMatrix4d

            Dim objICShape As Object
            objICShape = New ICShape
            objICShape.Shape = objTShapePart.instanceshape

            ' Multiplying by the part's sizebox-to-parent transform puts the point and normal in
            ' the cabinet's coordinates, where panel positions are compared.
            dmx = objICShape.SizeboxToParentTransform
            MxSW.MultiplySelfByMatrix(dmx)

            'Orientation (0, 0, 1- Upper)
            'Orientation (0, 0, -1- Bottom)
            'Orientation (1, 0, 0- Right)
            'Orientation (-1, 0, 0- Left)
            cVecDir.SetPosition(0, 0, 1)

            ' The vector is reset to +Z before the transform so the result is the normal in
            ' cabinet coordinates, whatever the caller passed in.
            cVecDir = MxSW.MultiplyByVector(cVecDir)

            ' Rounding to one decimal keeps only axis-aligned faces. For example, (0.02, 0, 0.998)
            ' becomes (0, 0, 1), while a slanted face matches no branch, so the lists stay empty
            ' and the result is False.
            Dim dRdX As Double = Math.Round(cVecDir.X, 1)
            Dim dRdY As Double = Math.Round(cVecDir.Y, 1)
            Dim dRdZ As Double = Math.Round(cVecDir.Z, 1)

            ' The translation is the picked point in cabinet coordinates, rounded to 8 decimals
            ' like the panel positions it is compared with.
            MxSW.GetTranslation(dPntX, dPntY, dPntZ)
            dPntX = Math.Round(dPntX, 8)
            dPntY = Math.Round(dPntY, 8)
            dPntZ = Math.Round(dPntZ, 8)

            Dim v As New ICVector4d
            v.SetPosition(dPntX, dPntY, dPntZ)

            'Find up and bottom part 
            Dim objUpPart, objBotPart As Object
            Dim dStartX As Double
            Dim dEndX As Double
            Try
                ' Hit on an upper face (+Z): the hit panel is the bottom. The nearest vertical
                ' panels below and above X are the sides, and the nearest horizontal panel above,
                ' within the X span between those sides, is the top.
                If dRdX = 0 And dRdY = 0 And dRdZ = 1 Then
                    cArrHor.Add(objTShapePart.instanceshape)
                    objUpPart = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, 0, -1, False, False)
                    ' With no left panel the span starts at 0; the span end likewise stays 0 when
                    ' no right panel is found.
                    dStartX = 0
                    If Not objUpPart Is Nothing Then dStartX = Utils.GetShapePositionX(objUpPart)
                    cArrVert.Add(objUpPart)

                    objBotPart = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, 0, 1, False, False)
                    If Not objBotPart Is Nothing Then dEndX = Utils.GetShapePositionX(objBotPart)
                    cArrVert.Add(objBotPart)

                    Dim objStartEndPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, dStartX, dEndX, 2, 1, False, False)
                    cArrHor.Add(objStartEndPart)
                ElseIf dRdX = 0 And dRdY = 0 And dRdZ = -1 Then
                    objUpPart = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, 0, -1, False, False)
                    dStartX = 0
                    If Not objUpPart Is Nothing Then dStartX = Utils.GetShapePositionX(objUpPart)
                    cArrVert.Add(objUpPart)

                    objBotPart = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, 0, 1, False, False)
                    If Not objBotPart Is Nothing Then dEndX = Utils.GetShapePositionX(objBotPart)
                    cArrVert.Add(objBotPart)

                    Dim objStartEndPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, dStartX, dEndX, 2, -1, False, False)
                    cArrHor.Add(objStartEndPart)
                    cArrHor.Add(objTShapePart.instanceshape)
                ElseIf dRdX = 1 And dRdY = 0 And dRdZ = 0 Then
                    'SHAPE PART
                    cArrVert.Add(objTShapePart.instanceshape)
                    Dim dStartPartX As Double = Utils.GetShapePositionX(objTShapePart.instanceshape)
                    'PART ENDING
                    Dim objEndPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, 0, 1, False, False)
                    Dim dEndPartX As Double
                    If Not objEndPart Is Nothing Then dEndPartX = Utils.GetShapePositionX(objEndPart)
                    cArrVert.Add(objEndPart)

                    Dim objStartEndPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, dStartPartX, dEndPartX, 2, -1, False, False)
                    cArrHor.Add(objStartEndPart)

                    Dim objTopPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, dStartPartX, dEndPartX, 2, 1, False, False)
                    cArrHor.Add(objTopPart)

                ElseIf dRdX = -1 And dRdY = 0 And dRdZ = 0 Then
                    Dim dEndPartX As Double = Utils.GetShapePositionX(objTShapePart.instanceshape)

                    Dim objStartPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, 0, -1, False, False)
                    Dim dStartPartX As Double = 0
                    If Not objStartPart Is Nothing Then dStartPartX = Utils.GetShapePositionX(objStartPart)
                    cArrVert.Add(objStartPart)
                    cArrVert.Add(objTShapePart.instanceshape)

                    Dim objTopPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, dStartPartX, dEndPartX, 2, -1, False, False)
                    cArrHor.Add(objTopPart)

                    Dim objBottomPart As Object = Me.getClosedPart(objTShapePart.instanceshape, dPntX, dPntY, dPntZ, dStartPartX, dEndPartX, 2, 1, False, False)
                    cArrHor.Add(objBottomPart)
                End If
            Catch
            End Try

            ' Nothing entries still count towards the two, so True here doesn't mean every side
            ' was found; DropHook checks the vertical entries again.
            If cArrHor.Count = 2 Or cArrVert.Count = 2 Then
                GetHollowSpace = True
            End If
        End If
    End Function
    'Getting Panel identified in a direction (+1, -1)
    Private Function getClosedPart(ByVal objRefPart As Object, ByVal dPntX As Double, ByVal dPntY As Double, ByVal dPntZ As Double, ByVal iOrientation As Integer, ByVal iDirection As Integer, ByVal bEvaluateY As Boolean, ByVal bEvaluateX As Boolean) As Object
        Dim objClosestPartToTop As Object = Nothing
        Dim scnUtils As New ICAOCommon.SceneUtils
        ' The large starting value acts as "nothing found yet" and shrinks to the distance of the
        ' best candidate so far.
        Dim dMaxDiff As Double = 100000000000000000
        ' Orientation 0 gives panels facing along X (sides) and orientation 2 gives panels facing
        ' along Z (tops and bottoms), as used by GetHollowSpace.
        Dim cArrParts2Check As ArrayList = Me.GetListOfPanels(objRefPart, iOrientation)
        Dim xRef As Double = Math.Round(Utils.GetShapePositionX(objRefPart), 8)
        Dim zRef As Double = Math.Round(Utils.GetShapePositionZ(objRefPart), 8)
        Dim ylRef As Double = Math.Round(Utils.GetPanelValue_L(objRefPart), 8)
        For i As Integer = 0 To cArrParts2Check.Count - 1
            Dim objShapePart As Object = cArrParts2Check.Item(i)
            ' Debug.Print is compiled only into debug builds and has no effect on the search.
            Debug.Print(objShapePart.name)
            ' The reference panel itself is never a candidate in this overload.
            If objShapePart Is objRefPart Then Continue For

            Dim objParent As Object = scnUtils.GetShapeParent(objShapePart)
            ' A panel is skipped when it or its parent is suppressed.
            If objParent.suppressed Or objShapePart.suppressed Then Continue For

            ' Positions and sizes are rounded to 8 decimals so values that differ only by
            ' floating-point noise compare as equal.
            Dim vntPartX As Double = (Math.Round(Utils.GetShapePositionX(objShapePart), 8))
            Dim vntPartY As Double = (Math.Round(Utils.GetShapePositionY(objShapePart), 8))
            Dim vntPartZ As Double = (Math.Round(Utils.GetShapePositionZ(objShapePart), 8))

            Dim lpValue As Double = Math.Round(Utils.GetPanelValue_H(objShapePart), 8)
            Dim ldValue As Double = Math.Round(Utils.GetPanelValue_L(objShapePart), 8)
            Dim lsValue As Double = Math.Round(Utils.GetPanelValue_S(objShapePart), 8)

            ' Orientation 2 searches along Z for the nearest panel above (+1) or below (-1) the
            ' point, whose X extent (X + L) reaches the point's X.
            If iOrientation = 2 Then
                'Looking for the closest Shape to the selected shape (searching to high)
                If iDirection > 0 Then
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = vntPartZ > dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And Math.Round(vntPartZ - dPntZ, 8) <= dMaxDiff
                    Else
                        bIsIn = vntPartZ > dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And Math.Round(vntPartZ - dPntZ, 8) <= dMaxDiff
                    End If
                    If (bIsIn) Then
                        ' A compound candidate replaces the best when strictly closer. A
                        ' non-compound one only replaces a non-compound best, so it can never be
                        ' the first pick. For example, with compound panels at Z 720 and 400 above
                        ' Z 18, the one at 400 wins with distance 382.
                        If (objShapePart.type = EyeShapeTypes.triCompoundShape) Then
                            If Math.Round(vntPartZ - dPntZ, 8) < dMaxDiff Then
                                dMaxDiff = Math.Round(vntPartZ - dPntZ, 8)
                                objClosestPartToTop = objShapePart
                            End If
                        Else
                            If (objClosestPartToTop IsNot Nothing AndAlso objClosestPartToTop.type <> EyeShapeTypes.triCompoundShape) Then
                                If Math.Round(vntPartZ - dPntZ, 8) < dMaxDiff Then
                                    dMaxDiff = Math.Round(vntPartZ - dPntZ, 8)
                                    objClosestPartToTop = objShapePart
                                End If
                            End If
                        End If
                    End If
                Else
                    'Looking for the closest Shape to the selected shape (searching to low)
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = vntPartZ < dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And Math.Round(dPntZ - vntPartZ, 8) < dMaxDiff
                    Else
                        bIsIn = vntPartZ < dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And Math.Round(dPntZ - vntPartZ, 8) < dMaxDiff
                    End If
                    If (bIsIn) Then
                        If (objShapePart.type = EyeShapeTypes.triCompoundShape) Then
                            If Math.Round(dPntZ - vntPartZ, 8) < dMaxDiff Then
                                dMaxDiff = Math.Round(dPntZ - vntPartZ, 8)
                                objClosestPartToTop = objShapePart
                            End If
                        Else
                            ' Below the point, a non-compound candidate's distance is taken from
                            ' its top face (Z + sizebox H), not from its base.
                            If Math.Round(dPntZ - (vntPartZ + Utils.GetSizeboxDimension_H(objShapePart)), 8) < dMaxDiff Then
                                dMaxDiff = Math.Round(dPntZ - (vntPartZ + Utils.GetSizeboxDimension_H(objShapePart)), 8)
                                objClosestPartToTop = objShapePart
                            End If
                        End If
                    End If
                End If
            ElseIf iOrientation = 0 Then
                ' For non-compound shapes H and L trade roles here: H becomes the extent along Z
                ' and L the extent along Y.
                If objShapePart.type <> EyeShapeTypes.triCompoundShape Then
                    ldValue = Math.Round(Utils.GetPanelValue_H(objShapePart), 8)
                    lpValue = Math.Round(Utils.GetPanelValue_L(objShapePart), 8)
                    lsValue = Math.Round(Utils.GetPanelValue_S(objShapePart), 8)
                End If
                If iDirection > 0 Then
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        ' A side panel qualifies when it lies beyond the point in X and the
                        ' point's Z falls within the panel's Z span.
                        bIsIn = vntPartX > dPntX And vntPartZ <= dPntZ And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And dPntZ <= (Math.Round(vntPartZ + ldValue, 8)) And Math.Round(vntPartX - dPntX, 8) < dMaxDiff
                    Else
                        bIsIn = vntPartX > dPntX And vntPartZ <= dPntZ And dPntZ <= (Math.Round(vntPartZ + ldValue, 8)) And Math.Round(vntPartX - dPntX, 8) < dMaxDiff
                    End If
                    If (bIsIn) Then
                        If vntPartX - dPntX < dMaxDiff Then
                            dMaxDiff = Math.Round(vntPartX - dPntX, 8)
                            objClosestPartToTop = objShapePart
                        End If
                    End If
                Else
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = vntPartX < dPntX And vntPartZ <= dPntZ And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And dPntZ <= (Math.Round(vntPartZ + ldValue, 8)) And dPntX - Math.Round(vntPartX + ldValue, 8) < dMaxDiff
                    Else
                        bIsIn = vntPartX < dPntX And vntPartZ <= dPntZ And dPntZ <= (Math.Round(vntPartZ + ldValue, 8)) And dPntX - Math.Round(vntPartX + ldValue, 8) < dMaxDiff
                    End If
                    If (bIsIn) Then
                        If (objShapePart.type = EyeShapeTypes.triCompoundShape) Then
                            ' On the low-X side, a compound panel's distance runs to its X, and a
                            ' non-compound one's runs to its face at X + sizebox L. For example,
                            ' point X 300 and a panel at X 0 with L 18 give 282.
                            If dPntX - vntPartX < dMaxDiff Then
                                dMaxDiff = Math.Round(dPntX - vntPartX, 8)
                                objClosestPartToTop = objShapePart
                            End If
                        Else
                            If Math.Round(dPntX - (vntPartX + Utils.GetSizeboxDimension_L(objShapePart)), 8) < dMaxDiff Then
                                dMaxDiff = Math.Round(dPntX - (vntPartX + Utils.GetSizeboxDimension_L(objShapePart)), 8)
                                objClosestPartToTop = objShapePart
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The list was built fresh by GetListOfPanels for this call only, so clearing it affects
        ' nothing else.
        cArrParts2Check.Clear()

        scnUtils = Nothing
        Return objClosestPartToTop
    End Function
    'Getting Panel identified in a specific position and direction (+1, -1)
    Private Function getClosedPart(ByVal objRefPart As Object, ByVal dPntX As Double, ByVal dPntY As Double, ByVal dPntZ As Double, ByVal dStart As Double, ByVal dEnd As Double, ByVal iOrientation As Integer, ByVal iDirection As Integer, ByVal bEvaluateY As Boolean, ByVal bEvaluateX As Boolean) As Object
        Dim objClosestPartToTop As Object = Nothing
        Dim dMaxDiff As Double = 100000000000000000
        Dim scnUtils As New ICAOCommon.SceneUtils
        ' Besides the point and direction, dStart and dEnd restrict candidates to those
        ' overlapping that X span. The reference part is not excluded by identity here; only the
        ' position tests filter it.
        Dim cArrParts2Check As ArrayList = Me.GetListOfPanels(objRefPart, iOrientation)
        Dim xRef As Double = Math.Round(Utils.GetShapePositionX(objRefPart), 8)
        Dim zRef As Double = Math.Round(Utils.GetShapePositionZ(objRefPart), 8)
        Dim ylRef As Double = Math.Round(Utils.GetPanelValue_L(objRefPart), 8)

        For i As Integer = 0 To cArrParts2Check.Count - 1
            Dim objShapePart As Object = cArrParts2Check.Item(i)
            Debug.Print(objShapePart.name)
            Dim objParent As Object = scnUtils.GetShapeParent(objShapePart)
            If objParent.suppressed Or objShapePart.suppressed Then Continue For

            Dim vntPartX As Double = (Math.Round(Utils.GetShapePositionX(objShapePart), 8))
            Dim vntPartY As Double = (Math.Round(Utils.GetShapePositionY(objShapePart), 8))
            Dim vntPartZ As Double = (Math.Round(Utils.GetShapePositionZ(objShapePart), 8))

            Dim lpValue As Double = Math.Round(Utils.GetPanelValue_H(objShapePart), 8)
            Dim ldValue As Double = Math.Round(Utils.GetPanelValue_L(objShapePart), 8)
            Dim lsValue As Double = Math.Round(Utils.GetPanelValue_S(objShapePart), 8)

            If iOrientation = 2 Then

                ' Non-compound panels get zero thickness, so the downward test compares their Z
                ' directly; compound ones are lowered by their S first.
                If objShapePart.type <> EyeShapeTypes.triCompoundShape Then lsValue = 0
                'Looking for the closest Shape to the selected shape (searching to high)
                If iDirection > 0 Then
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = vntPartZ > dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And Math.Round(vntPartZ - dPntZ, 8) <= dMaxDiff
                    Else
                        bIsIn = vntPartZ > dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And Math.Round(vntPartZ - dPntZ, 8) <= dMaxDiff
                    End If
                    If (bIsIn) Then
                        ' The overlap is strict: a part qualifies only if X + L > dStart and X <
                        ' dEnd. For example, with the span 0 to 582, a part at X 0 with L 600
                        ' qualifies.
                        If Math.Round(vntPartX + ldValue, 8) > dStart And vntPartX < dEnd Then
                            If (objShapePart.type = EyeShapeTypes.triCompoundShape) Then
                                ' Because bIsIn allows equal distances, a compound candidate at
                                ' the same distance as the current best replaces it, so the later
                                ' one in the list wins the tie.
                                dMaxDiff = Math.Round(vntPartZ - dPntZ, 8)
                                objClosestPartToTop = objShapePart
                            Else
                                ' A non-compound candidate at an equal distance replaces only a
                                ' non-compound best; a strictly closer one always replaces.
                                If Math.Round(vntPartZ - dPntZ, 8) = dMaxDiff Then
                                    If objClosestPartToTop IsNot Nothing AndAlso objClosestPartToTop.type <> EyeShapeTypes.triCompoundShape Then
                                        dMaxDiff = Math.Round(vntPartZ - dPntZ, 8)
                                        objClosestPartToTop = objShapePart
                                    End If
                                Else
                                    dMaxDiff = Math.Round(vntPartZ - dPntZ, 8)
                                    objClosestPartToTop = objShapePart
                                End If
                            End If
                        End If
                    End If
                Else
                    'Looking for the closest Shape to the selected shape (searching to low)
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = (Math.Round(vntPartZ - lsValue, 8)) < dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And Math.Round(dPntZ - vntPartZ, 8) <= dMaxDiff
                    Else
                        bIsIn = (Math.Round(vntPartZ - lsValue, 8)) < dPntZ And (Math.Round(vntPartX + ldValue, 8) >= dPntX) And Math.Round(dPntZ - vntPartZ, 8) <= dMaxDiff
                    End If
                    If (bIsIn) Then
                        If Math.Round(vntPartX + ldValue, 8) > dStart And vntPartX < dEnd Then
                            If (objShapePart.type = EyeShapeTypes.triCompoundShape) Then
                                dMaxDiff = Math.Round(dPntZ - vntPartZ, 8)
                                objClosestPartToTop = objShapePart
                            Else
                                ' As in the other overload, a non-compound panel below is measured
                                ' from its top face.
                                dMaxDiff = Math.Round(dPntZ - (vntPartZ + Utils.GetSizeboxDimension_H(objShapePart)), 8)
                                objClosestPartToTop = objShapePart
                            End If
                        End If
                    End If
                End If
            ElseIf iOrientation = 0 Then
                ' In this overload a candidate's base must be no higher than the reference part's
                ' Z plus its L, instead of enclosing the point's Z.
                If objShapePart.type <> EyeShapeTypes.triCompoundShape Then
                    ldValue = Math.Round(Utils.GetPanelValue_H(objShapePart), 8)
                    lpValue = Math.Round(Utils.GetPanelValue_L(objShapePart), 8)
                    lsValue = Math.Round(Utils.GetPanelValue_S(objShapePart), 8)
                End If
                If iDirection > 0 Then
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = vntPartX > dPntX And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And vntPartZ <= (Math.Round(zRef + ylRef, 8)) And Math.Round(vntPartX - dPntX, 8) < dMaxDiff
                    Else
                        bIsIn = vntPartX > dPntX And vntPartZ <= (Math.Round(zRef + ylRef, 8)) And Math.Round(vntPartX - dPntX, 8) < dMaxDiff
                    End If
                    If (bIsIn) Then

                        dMaxDiff = Math.Round(vntPartX - dPntX, 8)
                        objClosestPartToTop = objShapePart
                    End If
                Else
                    Dim bIsIn As Boolean
                    If bEvaluateY Then
                        bIsIn = vntPartX < dPntX And vntPartZ <= (Math.Round(zRef + ylRef, 8)) And (dPntY >= vntPartY And dPntY <= Math.Round(vntPartY + lpValue, 8)) And Math.Round(dPntX - vntPartX, 8) < dMaxDiff
                    Else
                        bIsIn = vntPartX < dPntX And vntPartZ <= (Math.Round(zRef + ylRef, 8)) And Math.Round(dPntX - vntPartX, 8) < dMaxDiff
                    End If
                    If (bIsIn) Then
                        If (objShapePart.type = EyeShapeTypes.triCompoundShape) Then
                            dMaxDiff = Math.Round(dPntX - vntPartX, 8)
                            objClosestPartToTop = objShapePart
                        Else
                            dMaxDiff = Math.Round(dPntX - (vntPartX + Utils.GetSizeboxDimension_L(objShapePart)), 8)
                            objClosestPartToTop = objShapePart
                        End If
                    End If
                End If
            End If
        Next

        cArrParts2Check.Clear()

        scnUtils = Nothing
        Return objClosestPartToTop
    End Function
    'Getting Panels (all or identified orientation)
    Public Function GetListOfPanels(ByVal objShape As Object, ByVal iOrient As Integer) As ArrayList
        Dim objCabAss As Object = Nothing
        Dim scnUtils As New ICAOCommon.SceneUtils

        Dim arrPanels As New ArrayList
        ' The return value is set to Nothing first, but the final Return always hands back
        ' arrPanels, so callers get a list, possibly empty.
        GetListOfPanels = Nothing

        If Not objShape Is Nothing Then
            ' A compound shape is two levels below the cabinet (panel, then panel group), while a
            ' group shape is taken as the cabinet itself; any other type yields an empty list.
            If objShape.Type = EyeShapeTypes.triCompoundShape Then
                Dim objPanelGroupShape As Object = scnUtils.GetShapeParent(objShape)
                objCabAss = scnUtils.GetShapeParent(objPanelGroupShape)
            ElseIf objShape.Type = EyeShapeTypes.triGroupShape Then
                objCabAss = objShape
            End If
            If Not objCabAss Is Nothing Then
                Dim iCntShp As Integer
                Dim iPanOr As Integer
                ' Only the first group component of the cabinet is scanned, with the host's
                ' 1-based indexing.
                iCntShp = objCabAss.Components(EyeShapeComponentTypes.triGroup).Item(1).Shapes.Count
                For i As Integer = 1 To iCntShp
                    Dim objShapePart As Object
                    objShapePart = objCabAss.Components(EyeShapeComponentTypes.triGroup).Item(1).Shapes.Item(i)
                    ' Nested cabinet assemblies are added whole, regardless of iOrient, so they
                    ' can be picked as neighbours like panels.
                    If Utils.IsCabinetAssembly(objShapePart) Then
                        arrPanels.Add(objShapePart)
                    Else
                        Dim arrPanel As ArrayList = Utils.GetShapesPanel(objShapePart)
                        If arrPanel.Count > 0 Then
                            For j As Integer = 0 To arrPanel.Count - 1
                                Dim objPanel As Object = arrPanel.Item(j)
                                iPanOr = Utils.GetPanelOrientation(objPanel)
                                'ATTENTION:
                                'Single Source of Panels is Orienteted (1 or -1) in Z Orientation 
                                'Single Source of Panels is Orienteted (1 or -1) in X Orientation plus other panels
                                If iOrient = 2 Then
                                    ' Horizontal searches also accept orientation 3, while every
                                    ' other value must match exactly.
                                    If iPanOr = iOrient Or iPanOr = 3 Then
                                        arrPanels.Add(objPanel)
                                    End If
                                Else
                                    If iPanOr = iOrient Then
                                        arrPanels.Add(objPanel)
                                    End If
                                End If
                            Next
                            ' The helper's temporary list is cleared once its panels have been
                            ' copied.
                            arrPanel.Clear()
                        End If
                    End If
                Next
            End If
        End If
        scnUtils = Nothing
        'Return list of shape of CabinetAssembly
        Return arrPanels
    End Function
    'Getting Panel Top 
    Private Function getPartTop() As Object
        Dim scnUtils As New ICAOCommon.SceneUtils
        ' Starting at 0 means only panels with Z above 0 can become the top, so a cabinet whose
        ' horizontal panels all sit at or below 0 yields Nothing.
        Dim dMaxDiff As Double = 0
        getPartTop = Nothing

        Dim cArrParts2Check As ArrayList = Me.GetListOfPanels(Me.m_objCabinetAssembly, 2)
        For i As Integer = 0 To cArrParts2Check.Count - 1
            Dim objShapePart As Object = cArrParts2Check.Item(i)
            Dim objParent As Object = scnUtils.GetShapeParent(objShapePart)
            If objParent.suppressed Or objShapePart.suppressed Then Continue For

            Dim vntPartZ As Double = Utils.GetShapePositionZ(objShapePart)
            'Looking for the highest Shape
            If (vntPartZ > dMaxDiff) Then
                getPartTop = objShapePart
                dMaxDiff = vntPartZ
            End If
        Next
        scnUtils = Nothing
    End Function
    'Getting Panel Bottom 
    Private Function getPartBottom() As Object
        Dim scnUtils As New ICAOCommon.SceneUtils
        ' The large start lets any horizontal panel qualify, and the lowest Z wins, with the first
        ' listed kept on ties.
        Dim dMaxDiff As Double = 10000000000000000
        getPartBottom = Nothing

        Dim cArrParts2Check As ArrayList = Me.GetListOfPanels(Me.m_objCabinetAssembly, 2)
        For i As Integer = 0 To cArrParts2Check.Count - 1
            Dim objShapePart As Object = cArrParts2Check.Item(i)
            Dim objParent As Object = scnUtils.GetShapeParent(objShapePart)
            If objParent.suppressed Or objShapePart.suppressed Then Continue For

            Dim vntPartZ As Double = (Utils.GetShapePositionZ(objShapePart))
            'Looking for the lowest Shape
            If (vntPartZ < dMaxDiff) Then
                getPartBottom = objShapePart
                dMaxDiff = vntPartZ
            End If
        Next
        scnUtils = Nothing
    End Function
    'Getting Panel Left  
    Private Function getPartLeft() As Object
        Dim scnUtils As New ICAOCommon.SceneUtils
        ' The large start lets any side panel qualify, and the lowest X wins; with one side panel
        ' it is also the rightmost when its X is above 0.
        Dim dMaxDiff As Double = 10000000000000000
        getPartLeft = Nothing

        Dim cArrParts2Check As ArrayList = Me.GetListOfPanels(Me.m_objCabinetAssembly, 0)
        For i As Integer = 0 To cArrParts2Check.Count - 1
            Dim objShapePart As Object = cArrParts2Check.Item(i)
            Dim objParent As Object = scnUtils.GetShapeParent(objShapePart)
            If objParent.suppressed Or objShapePart.suppressed Then Continue For

            Dim vntPartX As Double = (Utils.GetShapePositionX(objShapePart))
            'Looking for the leftmost Shape
            If (vntPartX < dMaxDiff) Then
                getPartLeft = objShapePart
                dMaxDiff = vntPartX
            End If
        Next
        scnUtils = Nothing
    End Function
    'Getting Panel Right 
    Private Function getPartRight() As Object
        Dim scnUtils As New ICAOCommon.SceneUtils
        ' Starting at 0 means a panel at X 0 can never be the right side, so a lone side panel at
        ' the origin leaves this Nothing.
        Dim dMaxDiff As Double = 0
        getPartRight = Nothing

        Dim cArrParts2Check As ArrayList = Me.GetListOfPanels(Me.m_objCabinetAssembly, 0)
        For i As Integer = 0 To cArrParts2Check.Count - 1
            Dim objShapePart As Object = cArrParts2Check.Item(i)
            Dim objParent As Object = scnUtils.GetShapeParent(objShapePart)
            If objParent.suppressed Or objShapePart.suppressed Then Continue For

            Dim vntPartX As Double = (Utils.GetShapePositionX(objShapePart))
            'Looking for the rightmost Shape
            If (vntPartX > dMaxDiff) Then
                getPartRight = objShapePart
                dMaxDiff = vntPartX
            End If
        Next
        scnUtils = Nothing
    End Function
End Class
