' Gives outside callers panel, drill, library, export and licence operations on the running
' IronCAD session. Each one turns an ICAPI element into the scene's tree shape and passes that
' shape to panel, drill, library or export helpers. The constructor attaches to the already
' running application and keeps it in m_objApp; every later call reads the active page from that
' stored reference. Commands that write geometry, parameters or export content first call
' VerifyLicense with a level, which sets the shared m_bValidLicense field, and then run a Friend
' worker with the logic. Queries read per-element attribute sets and the shape's first variable
' component, whose name decides whether a shape is a panel, generic panel, cabinet or hardware.
Option Explicit On
Imports interop.ValvaVik
Imports OKEDrill
Imports ElriNia
Imports GalleDex
Imports OKEPannello
Imports DordaTra
Imports Microsoft.Win32
Imports System.Security.Permissions

Partial Public Class OKEQuery
    ''' <summary>
    ''' Late-bound automation object, so members such as ActivePage and ZIronCADApp are resolved
    ''' only at run time and a wrong name fails only when that line runs.
    ''' </summary>
    Dim m_objApp As Object 'reference to IronCAD App

    ''' <summary>
    ''' Used in the shown code only to ask the host for the add-in licence bitmask in
    ''' GetLicenseInfo, GetOKELicenseType and VerifyLicense.
    ''' </summary>
    Dim m_cIZBaseApp As IZBaseApp

    ''' <summary>
    ''' Written by every VerifyLicense call and read by the gated public methods right after it. It
    ''' starts as False, so IsOikemaLicensed reports False until some gated method has run.
    ''' </summary>
    Dim m_bValidLicense As Boolean
    ''' <summary>
    ''' GetObject with an omitted path attaches to an instance already registered under that ProgID
    ''' and does not start one. When no instance is running it raises, and the caller gets an
    ''' ApplicationException from this constructor.
    ''' </summary>
    Public Sub New()

        'retrieve app from IronCAD
        Try
            Dim objApp As Object = GetObject(, "IronCAD.Application")

            If Not objApp Is Nothing Then
                m_objApp = objApp
            Else
                ' This throw is inside the same Try, so the Catch below replaces it and the caller
                ' only ever sees the IronCAD message, never this one.
                Throw New System.ApplicationException("Impossible to get a reference to the ActivePage")

            End If

        Catch ex As Exception
            Throw New System.ApplicationException("Impossible to get a reference to the IronCAD")

        End Try

        'retrieve the ZIronCADApp from app
        Try
            ' Fails with the ICAPI message if the automation object does not expose this property;
            ' the field then stays Nothing and the licence-bitmask calls fall back to 0.
            m_cIZBaseApp = m_objApp.ZIronCADApp

        Catch ex As Exception
            Throw New System.ApplicationException("Impossible to get a reference to the IronCAD ICAPI")

        End Try
    End Sub
    ''' <summary>
    ''' Level 2 gate. Unlike the other gated commands it does not throw when the check fails but
    ''' returns a builder holding the message text, so callers must inspect the content to tell a
    ''' refusal from real export output.
    ''' </summary>
    Public Function CreateIniContent(cIZElement As IZElement) As System.Text.StringBuilder
        VerifyLicense(2)
        If m_bValidLicense Then
            Return CreateIniContentLicensed(cIZElement)
        Else
            Return New System.Text.StringBuilder("License not found !")
        End If


    End Function
    ' The export itself, as the licence check above lets it run.
    Friend Function CreateIniContentLicensed(cIZElement As IZElement) As System.Text.StringBuilder
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                ' On older hosts this mapping works through the selection, so it briefly changes
                ' and then restores the user's selection.
                Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                'create an instance of ExportToQCAM
                Dim pExportQCAM As ExportToQCAM
                pExportQCAM = New ExportToQCAM
                ' ExportPart gets both the ICAPI element and its tree shape, and its builder is
                ' returned to the caller unchanged.
                Return pExportQCAM.ExportPart(cIZElement, objTshape)
            Catch ex As Exception
                ' Only the message is kept; the inner exception's type and stack are not passed
                ' on, so callers can only catch ApplicationException. Every worker below follows
                ' the same pattern.
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Function
    ''' <summary>
    ''' Level 1 gate. Passing no element, or Nothing, makes the worker drill the whole page instead
    ''' of one element.
    ''' </summary>
    Public Sub ApplyDrill(Optional cIZElement As IZElement = Nothing)
        VerifyLicense(1)
        If m_bValidLicense Then
            ApplyDrillLicensed(cIZElement)
        Else
            Throw New System.ApplicationException("License not found !")
        End If


    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub ApplyDrillLicensed(Optional cIZElement As IZElement = Nothing)
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                ' With an element, only its tree shape is drilled. Without one, the page's root
                ' shape is handed to the same routine, so the whole scene is processed.
                If Not cIZElement Is Nothing Then
                    Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                    Dim pDrill As Drill
                    pDrill = New Drill
                    pDrill.StartDrillElaborationToTShape(objTshape)
                Else
                    Dim pDrill As Drill
                    pDrill = New Drill
                    pDrill.StartDrillElaborationToTShape(oPage.shape)
                End If
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Level 1 gate; throws ApplicationException when neither licence stage accepts the request.
    ''' </summary>
    Public Sub RemoveDrill(cIZElement As IZElement)
        VerifyLicense(1)
        If m_bValidLicense Then
            RemoveDrillLicensed(cIZElement)
        Else
            Throw New System.ApplicationException("License not found !")
        End If
    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub RemoveDrillLicensed(cIZElement As IZElement)
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                ' The local named m_Drill is a fresh Drill for this call, not a field shared with
                ' other methods.
                Dim m_Drill As New Drill
                Dim m_CIZApp As IZBaseApp
                m_CIZApp = cIZElement.Application
                ' The DRILL_IS_ACTIVE set exists on the application's attribute manager only while
                ' RemoveDrillHoles runs, because it is created just before the call and removed
                ' just after. If RemoveDrillHoles throws, the removal line is skipped and the set
                ' stays in place.
                m_CIZApp.AttributeMgr.CreateAttributeSet("DRILL_IS_ACTIVE")
                m_Drill.RemoveDrillHoles(objTshape)
                m_CIZApp.AttributeMgr.RemoveAttributeSet("DRILL_IS_ACTIVE")

                ' Refreshes the page after the holes are gone so the scene shows the change.
                oPage.update()
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Does no check of its own; it returns whatever the last VerifyLicense call stored, which
    ''' depends on the level that call asked for. For example, after a passing level 0 call it is
    ''' True even if level 2 would fail.
    ''' </summary>
    Public Function IsOikemaLicensed() As Boolean
        Return m_bValidLicense
    End Function
    ''' <summary>
    ''' Level 1 gate; the worker passes the active page to LibraryMgr.OpenLibrary.
    ''' </summary>
    Public Sub OpenLibrary()
        VerifyLicense(1)
        If m_bValidLicense Then
            OpenLibraryLicensed()
        Else
            Throw New System.ApplicationException("License not found !")
        End If
    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub OpenLibraryLicensed()
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage

                Dim cLibraryMgr As LibraryMgr
                cLibraryMgr = New LibraryMgr
                cLibraryMgr.OpenLibrary(oPage)
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Level 0 gate, the level that needs bit 2 of the host licence bitmask in VerifyLicense.
    ''' </summary>
    Public Sub OpenLibraryMaterial()
        VerifyLicense(0)
        If m_bValidLicense Then
            OpenLibraryMaterialLicensed()
        Else
            Throw New System.ApplicationException("License not found !")
        End If
    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub OpenLibraryMaterialLicensed()
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage

                Dim pPanelloMgr As Pannello
                pPanelloMgr = New Pannello
                pPanelloMgr.OpenMaterialDefinition(oPage)
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Level 0 gate. The worker only acts on panels and generic panels; any other element, or one
    ''' with no tree shape, returns without doing anything or raising.
    ''' </summary>
    Public Sub OpenPanelManager(cIZElement As IZElement)
        VerifyLicense(0)
        If m_bValidLicense Then
            OpenPanelManagerLicensed(cIZElement)
        Else
            Throw New System.ApplicationException("License not found !")
        End If
    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub OpenPanelManagerLicensed(cIZElement As IZElement)
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                If Not objTshape Is Nothing Then
                    ' Panels are tested before generic panels. The two name prefixes differ, so at
                    ' most one branch matches and a given shape is edited by exactly one manager.
                    If IsShapeAPanel(objTshape.instanceshape) Then
                        Dim pPanelloMgr As Pannello
                        pPanelloMgr = New Pannello
                        pPanelloMgr.EditPanel(objTshape.instanceshape)
                    ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                        Dim pPanelloMgr As Generic
                        pPanelloMgr = New Generic
                        pPanelloMgr.EditPanel(objTshape.instanceshape)
                    End If
                End If
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Level 1 gate. The worker hands the element's instance shape to
    ''' Generic.StartCreationOfGenericPanel and skips elements with no tree shape.
    ''' </summary>
    Public Sub CreateGenericPanel(cIZElement As IZElement)
        VerifyLicense(1)
        If m_bValidLicense Then
            CreateGenericPanelLicensed(cIZElement)
        Else
            Throw New System.ApplicationException("License not found !")
        End If
    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub CreateGenericPanelLicensed(cIZElement As IZElement)
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                If Not objTshape Is Nothing Then
                    Dim pPanelloMgr As Generic
                    pPanelloMgr = New Generic
                    pPanelloMgr.StartCreationOfGenericPanel(objTshape.instanceshape)
                End If
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Negative members report failures. Exception is returned for a panel whose rounded rotation
    ''' fits no rule, NotValidElement for anything that is not a panel; the non-negative members are
    ''' the recognised orientations.
    ''' </summary>
    Public Enum OikemaPanelOrientation
        Exception = -1
        NotValidElement = -2
        Lateral = 0
        Front = 1
        Top = 2
        TopInclined = 3
        Undefined = 4
    End Enum
    ''' <summary>
    ''' Returned by getOikemaElementType. None is the result for elements that match no test or have
    ''' no tree shape.
    ''' </summary>
    Public Enum OikemaElementType
        Exception = -1
        None = 0
        Cabinet = 1
        Panel = 2
        GenericPanel = 3
        Hardware = 4
        AssemblyHardware = 5
    End Enum
    ''' <summary>
    ''' getOikemaHardwareType converts a stored integer into this enum, so a stored value outside
    ''' -1, 0 and 1 comes back as an unnamed enum value.
    ''' </summary>
    Public Enum OikemaHardwareType
        NotValid = -1
        Structural = 0
        Cosmetic = 1
    End Enum
    ''' <summary>
    ''' Reads the panel's axis-angle rotation, rounds all four numbers to whole values, and
    ''' classifies them in order. Math.Round rounds halves to even, so 0.5 becomes 0 and 1.5 becomes
    ''' 2. Example: axis (0, 0.2, -0.98) with angle 89.6 rounds to (0, 0, -1) and 90, which gives
    ''' Front.
    ''' </summary>
    Public Function GetOikemaPanelOrientation(cIZElement As IZElement) As OikemaPanelOrientation
        Dim fRotx, fRoty, fRotZ, fRotAngle As Double
        Dim iReturnCode As OikemaPanelOrientation = OKEQuery.OikemaPanelOrientation.Undefined
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If IsShapeAPanel(objTshape.instanceshape) Then
                GetShapeRotation(objTshape.instanceshape, fRotx, fRoty, fRotZ, fRotAngle)
                fRotx = System.Math.Round(fRotx)
                fRoty = System.Math.Round(fRoty)
                fRotZ = System.Math.Round(fRotZ)
                fRotAngle = System.Math.Round(fRotAngle)

                ' A panel starts from Exception, so any rotation that passes none of the tests
                ' below is reported as Exception rather than Undefined.
                iReturnCode = OikemaPanelOrientation.Exception
                ' An angle of zero means no rotation at all, whatever the axis, so it counts as
                ' Lateral.
                If fRotAngle = 0 Then
                    iReturnCode = OikemaPanelOrientation.Lateral
                ElseIf fRotx = 0 And fRoty = 0 And Math.Abs(fRotZ) = 1 And Math.Abs(fRotAngle) < 50 Then
                    iReturnCode = OikemaPanelOrientation.Lateral
                ElseIf fRotx = 0 And fRoty = 0 And fRotZ = -1 And Math.Abs(fRotAngle) > 50 Then
                    iReturnCode = OikemaPanelOrientation.Front
                ElseIf fRotx = 0 And fRoty = 1 And fRotZ = 0 And fRotAngle = 90 Then
                    iReturnCode = OikemaPanelOrientation.Top
                ElseIf fRotx = 0 And fRoty = 1 And fRotZ = 0 And fRotAngle <> 0 Then
                    iReturnCode = OikemaPanelOrientation.TopInclined
                End If
            Else
                Return OikemaPanelOrientation.NotValidElement
            End If

        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try

        Return iReturnCode
    End Function
    ''' <summary>
    ''' Tests run in a fixed order and the first match wins. The cabinet test requires a group
    ''' shape, and the panel and generic-panel tests require a compound shape, so a group shape
    ''' named PROPanelXT is reported as Cabinet, never as Panel. The hardware tests check only the
    ''' name, not the shape type.
    ''' </summary>
    Public Function getOikemaElementType(cIZElement As IZElement) As OikemaElementType
        Dim iReturnCode As OikemaElementType = OikemaElementType.None
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If Not objTshape Is Nothing Then
                If IsCabinetAssembly(objTshape.instanceshape) Then
                    iReturnCode = OikemaElementType.Cabinet
                    ' VB allows GoTo to leave a Try block for the label after it. When no test
                    ' matches, control falls through to the same label and None is returned.
                    GoTo Uscita
                ElseIf IsShapeAPanel(objTshape.instanceshape) Then
                    iReturnCode = OikemaElementType.Panel
                    GoTo Uscita
                ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                    iReturnCode = OikemaElementType.GenericPanel
                    GoTo Uscita
                ElseIf IsHWComponent(objTshape.instanceshape) Then
                    iReturnCode = OikemaElementType.Hardware
                    GoTo Uscita
                ElseIf IsAssemblyHW(objTshape.instanceshape) Then
                    iReturnCode = OikemaElementType.AssemblyHardware
                    GoTo Uscita
                End If
            End If

        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Only elements whose first variable is named HWAssembly are typed. All other elements keep
    ''' NotValid, and a failed read inside GetTypeOfHardware yields 0, which is Structural.
    ''' </summary>
    Public Function getOikemaHardwareType(cIZElement As IZElement) As OikemaHardwareType
        Dim iReturnCode As OikemaHardwareType = OikemaHardwareType.NotValid
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If Not objTshape Is Nothing Then
                If IsAssemblyHW(objTshape.instanceshape) Then
                    iReturnCode = GetTypeOfHardware(objTshape.instanceshape)
                    GoTo Uscita
                End If
            End If

        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' dOverDimensions is filled in place and needs at least three elements. On a False result the
    ''' ByRef outputs may be left as passed or only partly written.
    ''' </summary>
    Public Function getOikemaPanelInfo(cIZElement As IZElement, ByRef iGrainDirection As Integer, ByRef strExternalCode As String, ByRef strMaterial As String, ByRef iRefParamType As Integer, ByRef dOverDimensions As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If Not objTshape Is Nothing Then
                If IsShapeAPanel(objTshape.instanceshape) Then
                    If GetPanelAttributes(cIZElement, iGrainDirection, strExternalCode, strMaterial, dOverDimensions) Then
                        Dim CompVariable As Object = objTshape.instanceshape.Components(eyeShapeComponentTypes.triVariable).Item(1)
                        ' The late-bound Value converts to Boolean, so any non-zero number sets
                        ' iRefParamType to 1. Otherwise iRefParamType, like every output for
                        ' generic panels, is left as the caller passed it.
                        If CompVariable.Variable(eyeVariableComponentVariables.triNumber, 110).Value Then
                            iRefParamType = 1
                        End If
                        iReturnCode = True
                        GoTo Uscita
                    End If
                ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                    If GetGenericPanelAttributes(cIZElement, iGrainDirection, strExternalCode, strMaterial, dOverDimensions) Then
                        iReturnCode = True
                        GoTo Uscita
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Returns 0 for non-panels, missing attribute sets and read errors, so a stored 0 cannot be
    ''' told apart from a missing value.
    ''' </summary>
    Public Function getOikemaPanelBorderSide(cIZElement As IZElement) As Integer
        Dim iReturnCode As Integer = 0
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If Not objTshape Is Nothing Then
                If IsShapeAPanel(objTshape.instanceshape) Then
                    iReturnCode = GetPanelBorderSide(cIZElement)
                    GoTo Uscita
                ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                    iReturnCode = GetGenericPanelBorderSide(cIZElement)
                    GoTo Uscita
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' For both panel kinds the number goes first into numeric variable 121 of the shape, then into
    ''' the IDBorderRef attribute. The return value reflects only the attribute write, and the
    ''' variable keeps the new value even when the attribute set is missing and False comes back.
    ''' </summary>
    Public Function SetOikemaPanelBorderSide(cIZElement As IZElement, iBorderIndex As Integer) As Boolean
        Dim iReturnCode As Boolean = False
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If Not objTshape Is Nothing Then
                If IsShapeAPanel(objTshape.instanceshape) Then
                    Dim compVariable As Object = objTshape.instanceshape.Components(eyeShapeComponentTypes.triVariable).Item(1)
                    compVariable.Variable(eyeVariableComponentVariables.triNumber, 121).Value = iBorderIndex
                    iReturnCode = SetPanelBorderSide(cIZElement, iBorderIndex)
                    GoTo Uscita
                ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                    Dim compVariable As Object = objTshape.instanceshape.Components(eyeShapeComponentTypes.triVariable).Item(1)
                    compVariable.Variable(eyeVariableComponentVariables.triNumber, 121).Value = iBorderIndex
                    iReturnCode = SetGenericPanelBorderSide(cIZElement, iBorderIndex)
                    GoTo Uscita
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Level 1 gate. On failure it returns silently instead of throwing, unlike the other gated
    ''' commands.
    ''' </summary>
    Public Sub HighlightOikemaPanelBorder(cIZElement As IZElement, iIndex As Integer)
        VerifyLicense(1)
        If m_bValidLicense Then
            HighlightOikemaPanelBorderLicensed(cIZElement, iIndex)
        End If
    End Sub
    ' The command itself, as the licence check above lets it run.
    Friend Sub HighlightOikemaPanelBorderLicensed(cIZElement As IZElement, iIndex As Integer)
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                If Not objTshape Is Nothing Then
                    If IsShapeAPanel(objTshape.instanceshape) Then
                        Dim pPanelloMgr As Pannello
                        pPanelloMgr = New Pannello(objTshape.instanceshape, cIZElement)
                        ' The caller's index is one-based and the managers take zero-based
                        ' indices, so 3 highlights border 2. An index of 0 or below only clears
                        ' the preview, with the flag set to True.
                        If iIndex >= 1 Then
                            ' The previous preview is removed before the new border is drawn, so
                            ' at most one border is highlighted after this call.
                            pPanelloMgr.RemoveHighlightPreview(False)
                            pPanelloMgr.HilightSelectedBorder(iIndex - 1)
                        Else
                            pPanelloMgr.RemoveHighlightPreview(True)
                        End If
                    ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                        Dim pPanelloMgr As Generic
                        pPanelloMgr = New Generic(objTshape.instanceshape, cIZElement)
                        If iIndex >= 1 Then
                            pPanelloMgr.RemoveHighlightPreview(False)
                            pPanelloMgr.HilightSelectedBorder(iIndex - 1)
                        Else
                            pPanelloMgr.RemoveHighlightPreview(True)
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
    End Sub
    ''' <summary>
    ''' Level 0 gate; returns False without throwing when the licence is refused.
    ''' </summary>
    Public Function setOikemaPanelInfo(cIZElement As IZElement, iGrainDirection As Integer, strCategory As String, strExternalCode As String, strMaterial As String, dOverDimensions As Double(), bApplyTexture As Boolean) As Boolean
        Dim iReturnCode As Boolean = False
        VerifyLicense(0)
        If m_bValidLicense Then
            iReturnCode = setOikemaPanelInfoLicensed(cIZElement, iGrainDirection, strCategory, strExternalCode, strMaterial, dOverDimensions, bApplyTexture)
        End If
        Return iReturnCode
    End Function
    ' The command itself, as the licence check above lets it run.
    Friend Function setOikemaPanelInfoLicensed(cIZElement As IZElement, iGrainDirection As Integer, strCategory As String, strExternalCode As String, strMaterial As String, dOverDimensions As Double(), bApplyTexture As Boolean) As Boolean
        Dim iReturnCode As Boolean = False
            Try
                'retrieve reference to active page
                Dim oPage As Object = m_objApp.ActivePage
                Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
                If Not objTshape Is Nothing Then
                    If IsShapeAPanel(objTshape.instanceshape) Then
                        Dim pPanel As New Pannello(objTshape.instanceshape, cIZElement)
                        ' Material data is resolved first, then grain, overdimensions and texture
                        ' are assigned, and only StorePanelInformations persists them. After that,
                        ' features are unsuppressed and the shape is updated, so properties set
                        ' after the store would not be saved.
                        pPanel.GetMaterialInformations(strCategory, strExternalCode, strMaterial)
                        pPanel.GrainDirection = iGrainDirection
                        ' ToString follows the current culture, so under a comma-decimal culture
                        ' 2.5 prints as "2,5". The Replace turns it into "2.5". A shorter array
                        ' raises IndexOutOfRange, which is rethrown as ApplicationException.
                        pPanel.OverdimValueL = dOverDimensions(0).ToString.Replace(",", ".")
                        pPanel.OverdimValueH = dOverDimensions(1).ToString.Replace(",", ".")
                        pPanel.OverdimValueS = dOverDimensions(2).ToString.Replace(",", ".")
                        pPanel.ApplyTexture = bApplyTexture
                        pPanel.StorePanelInformations()
                        pPanel.SetFeaturesSuppressedState(False)
                        objTshape.instanceshape.update()
                        iReturnCode = True
                        GoTo Uscita
                    ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                        Dim pPanel As New Generic(objTshape.instanceshape, cIZElement)
                        ' Only the generic path loads cover and border data before resolving
                        ' materials; the panel path goes straight to GetMaterialInformations.
                        pPanel.GetPanelCoverBorderInfo(False)
                        pPanel.GetMaterialInformations(strCategory, strExternalCode, strMaterial)
                        pPanel.GrainDirection = iGrainDirection
                        pPanel.OverdimValueL = dOverDimensions(0).ToString.Replace(",", ".")
                        pPanel.OverdimValueH = dOverDimensions(1).ToString.Replace(",", ".")
                        pPanel.OverdimValueS = dOverDimensions(2).ToString.Replace(",", ".")
                        pPanel.ApplyTexture = bApplyTexture
                        pPanel.StorePanelInformations()
                        pPanel.SetFeaturesSuppressedState(False)
                        objTshape.instanceshape.update()
                        iReturnCode = True
                        GoTo Uscita
                    End If
                End If

            Catch ex As Exception
                Throw New System.ApplicationException(ex.Message)
            End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Works on sides 0 to 3. Each side runs in its own Try with an empty Catch, so a short array
    ''' or a missing border skips that side without stopping the others. A negative iBorderSide
    ''' leaves the reference border and the stored panel data untouched.
    ''' </summary>
    Public Function setOikemaPanelBorderInfo(cIZElement As IZElement, strCategory As String, strExternalCode As String(), strMaterial As String(), dThicknesses As Double(), iBorderSide As Integer) As Boolean
        Dim iReturnCode As Boolean = False
        VerifyLicense(0)
        Try
            'retrieve reference to active page
            Dim oPage As Object = m_objApp.ActivePage
            Dim objTshape As Object = XformIZElementToTShape(oPage, cIZElement)
            If Not objTshape Is Nothing Then
                If IsShapeAPanel(objTshape.instanceshape) Then
                    Dim pPanel As Pannello
                    pPanel = New Pannello(objTshape.instanceshape, cIZElement)
                    If iBorderSide >= 0 Then
                        pPanel.RefBorder = iBorderSide
                        pPanel.StorePanelInformations()
                    End If
                    Dim i As Integer
                    For i = 0 To 3
                        Try
                            Dim pBorder As Border
                            pBorder = pPanel.Borders(i)
                            ' A side is activated only when both its code and its material are
                            ' non-empty. VB treats a Nothing string as equal to "", so Nothing
                            ' entries count as empty. Example: codes {"A","","B","C"} with
                            ' materials {"m","m","","m"} activate sides 0 and 3 and deactivate
                            ' sides 1 and 2.
                            If strExternalCode(i) <> "" And strMaterial(i) <> "" Then
                                pBorder.MaterialCategory = strCategory
                                pBorder.Materiale = strMaterial(i)
                                pBorder.MaterialType = strExternalCode(i)
                                ' Called after the category, material and type fields are assigned
                                ' and before the thickness, with the same three values passed
                                ' again together with the border.
                                pPanel.GetBorderMaterialInformations(strCategory, strExternalCode(i), strMaterial(i), pBorder)
                                pBorder.Thickness = dThicknesses(i)
                                pBorder.IsActive = True
                                pBorder.SetBorderInformation()
                            Else
                                pBorder.IsActive = False
                                pBorder.SetBorderInformation()
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    pPanel.SetFeaturesSuppressedState(False)
                    ' Only the panel path refreshes the cover and border textures; the generic
                    ' path ends after unsuppressing features and updating the shape.
                    pPanel.UpdateDisplayCoverBordersTextures(False)
                    objTshape.instanceshape.update()
                    iReturnCode = True
                    GoTo Uscita
                ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
                    Dim pPanel As Generic
                    pPanel = New Generic(objTshape.instanceshape, cIZElement)
                    pPanel.GetPanelCoverBorderInfo(False)
                    If iBorderSide >= 0 Then
                        pPanel.RefBorder = iBorderSide
                        pPanel.StorePanelInformations()
                    End If
                    Dim i As Integer
                    For i = 0 To 3
                        Try
                            Dim pBorder As Border
                            pBorder = pPanel.Borders(i)
                            If strExternalCode(i) <> "" And strMaterial(i) <> "" Then
                                pBorder.MaterialCategory = strCategory
                                pBorder.Materiale = strMaterial(i)
                                pBorder.MaterialType = strExternalCode(i)
                                pPanel.GetBorderMaterialInformations(strCategory, strExternalCode(i), strMaterial(i), pBorder)
                                pBorder.Thickness = dThicknesses(i)
                                pBorder.IsActive = True
                                pBorder.SetBorderInformation()
                            Else
                                pBorder.IsActive = False
                                pBorder.SetBorderInformation()
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    pPanel.SetFeaturesSuppressedState(False)
                    objTshape.instanceshape.update()
                    iReturnCode = True
                    GoTo Uscita
                End If
            End If

        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Builds the name from the element's name and id joined by an underscore; a part named Side
    ''' with id 42 gives "Side_42". The two ByRef parameters are never read or written.
    ''' </summary>
    Public Function getOikemaElementFileName(cIZElement As IZElement, ByRef iGrainDirection As Integer, ByRef strExternalCode As String) As String
        Dim iReturnCode As String = ""
        Try
            iReturnCode = cIZElement.Name & "_" & cIZElement.Id
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Counts the features whose operation is subtract, and only on part elements; any other
    ''' element type, or a part with no features, returns 0.
    ''' </summary>
    Public Function getCNCFeaturesFromPanel(cIZElement As IZElement) As Integer
        Dim i As Integer = 0
        Try
            If cIZElement.Type = eZElementType.Z_ELEMENT_PART Then
                Dim cIZPartFeatureMgr As IZPartFeatureMgr
                Dim oFeats() As Object
                ' The assignment queries the part element for its feature-manager interface; an
                ' element without it throws, and that is rethrown as ApplicationException.
                cIZPartFeatureMgr = cIZElement
                oFeats = cIZPartFeatureMgr.GetFeatures
                If Not oFeats Is Nothing Then
                    Dim j As Integer
                    For j = 0 To oFeats.Length - 1
                        Dim cIZFeature As IZFeature
                        cIZFeature = oFeats(j)
                        If cIZFeature.OperationType = eZOperationType.Z_SUBTRACT Then
                            i += 1
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try

        Return i
    End Function
    ''' <summary>
    ''' The helper resizes the caller's arrays through ByRef, so after a call they may have a
    ''' different length than before. True means at least one active border was read.
    ''' </summary>
    Public Function getOikemaPanelBorderInfo(cIZElement As IZElement, ByRef strCategories As String(), ByRef strMaterials As String(), ByRef strEdgeBandCodes As String(), ByRef dblEdgeBandThicknesses As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        Try
            If GetPanelBorderAttributes(cIZElement, strCategories, strMaterials, strEdgeBandCodes, dblEdgeBandThicknesses) Then
                iReturnCode = True
                GoTo Uscita
            End If
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function

    ''' <summary>
    ''' Both output arrays come back with two elements, one for each cover set. True when at least
    ''' one cover attribute set exists, even if it is inactive.
    ''' </summary>
    Public Function getOikemaPanelCoverInfo(cIZElement As IZElement, ByRef strCoverCodes As String(), ByRef dblCoverThicknesses As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        Try
            If GetPanelCoverAttributes(cIZElement, strCoverCodes, dblCoverThicknesses) Then
                iReturnCode = True
                GoTo Uscita
            End If
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
Uscita:
        Return iReturnCode
    End Function

    ''' <summary>
    ''' Assemblies read their own BOM part number. Every other element is cast to IZPart, so an
    ''' element that is neither fails the cast and comes back as ApplicationException.
    ''' </summary>
    Public Function getOikemaHWExternalCode(cIZElement As IZElement) As String
        Dim iReturnCode As String = ""
        Try
            Dim cIZAssembly As IZAssembly
            If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                cIZAssembly = cIZElement
                iReturnCode = cIZAssembly.BOMPartNumber

            Else
                Dim cIZPart As IZPart
                cIZPart = cIZElement
                iReturnCode = cIZPart.BOMPartNumber
            End If
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message)
        End Try

        Return iReturnCode
    End Function
    ''' <summary>
    ''' A non-zero bitmask from the host is turned into one tag per set bit, joined with no
    ''' separator; for example 12 (8+4) gives the first two tags. A zero mask falls back to the
    ''' file-based lookup. dEndSupportDate is written only on that fallback path, and strLicType is
    ''' unchanged when the fallback fails or reports a code not listed.
    ''' </summary>
    Public Sub GetLicenseInfo(ByRef strLicType As String, ByRef dEndSupportDate As Date)
        Dim iLicType As Integer = 0 'MESSAGGIO DI ERRORE indica committimento ICAPI rallentato
        Try
            ' A failing host call is swallowed, leaving 0, which sends the method down the
            ' file-based path.
            iLicType = m_cIZBaseApp.GetAddinLicenseType(1151)
        Catch ex As Exception

        End Try


        Dim iPoL As Integer
        iPoL = iLicType And 8
        Dim iPoS As Integer
        iPoS = iLicType And 4
        Dim iPT As Integer
        iPT = iLicType And 2
        Dim iPST As Integer
        iPST = iLicType And 1
        If iLicType = 0 Then
            Dim iOKELicType As Integer = 0
            If GetOKELicenseInfo(iOKELicType, dEndSupportDate) Then
                Select Case iOKELicType
                    Case 0
                        strLicType = "License not found"
                    Case 1
                        strLicType = "Oikema"
                    Case 2
                        strLicType = "Paraflex LT"
                    Case 3
                        strLicType = "Paraflex LTExport"
                    Case -1 'OKE license not valid
                        strLicType = "Oikema License Not Valid"
                    Case -2 'OKE license not valid
                        strLicType = "Paraflex License Not Valid"
                End Select
            End If
        Else
            Dim strPoL As String = ""
            If iPoL > 0 Then
                strPoL = "-Paraflex CAM-"
            End If
            Dim strPoS As String = ""
            If iPoS > 0 Then
                strPoS = "-Paraflex PRO-"
            End If
            Dim strPSoS As String = ""
            If iPT > 0 Then
                strPSoS = "-Paraflex Starter-"
            End If
            Dim strPSoST As String = ""
            If iPST > 0 Then
                strPSoST = "-Paraflex Trial-"
            End If

            strLicType = strPoL & strPoS & strPSoS & strPSoST
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 whenever the host bitmask is non-zero, because no assignment to the result happens
    ''' on that path. Otherwise it gives 1 or -1 from the licence file in the registry folder, 2, 3
    ''' or -2 from the other licence file, and 0 when an exception is swallowed.
    ''' </summary>
    Public Function GetOKELicenseType() As Integer
        Dim iLicType As Integer = 0 'MESSAGGIO DI ERRORE indica committimento ICAPI rallentato
        Try
            iLicType = m_cIZBaseApp.GetAddinLicenseType(1151)
        Catch ex As Exception

        End Try
        If iLicType = 0 Then
            Try
                Dim pOikemaLic As New OikemaMain.OikemaLic
                pOikemaLic.SilentMode = False
                ' Assigning to the function name sets the return value without leaving the
                ' function, so the later assignments overwrite it.
                GetOKELicenseType = 0
                If My.Computer.FileSystem.FileExists(GetAppFolder() & "\OikemaEng.lic") Then
                    'Eliminato controllo su Expire date, voluto dal committente
                    If pOikemaLic.GetProductLicensed(GetAppFolder() & "\OikemaEng.lic") Then
                        GetOKELicenseType = 1
                    Else
                        GetOKELicenseType = -1
                    End If
                    pOikemaLic = Nothing
                Else
                    Dim strOKEParaflexLicFullPath As String = ""
                    ' The second licence file is looked up in the application folder first and
                    ' then in its parent. If it is in neither, the path stays empty and
                    ' GetProductLicensed decides the outcome.
                    Dim strOKEParaflexLicDirectory As String = My.Application.Info.DirectoryPath
                    If System.IO.File.Exists(strOKEParaflexLicDirectory + "\OKEParaflex.lic") Then
                        strOKEParaflexLicFullPath = strOKEParaflexLicDirectory + "\OKEParaflex.lic"
                    Else
                        strOKEParaflexLicDirectory = My.Application.Info.DirectoryPath & "\..\"
                        If System.IO.File.Exists(strOKEParaflexLicDirectory + "\OKEParaflex.lic") Then
                            strOKEParaflexLicFullPath = strOKEParaflexLicDirectory + "\OKEParaflex.lic"
                        End If
                    End If
                    pOikemaLic.ProductToVerify = -1
                    If pOikemaLic.GetProductLicensed(strOKEParaflexLicFullPath) Then
                        ' A product that verifies but has neither ID keeps the 0 set earlier.
                        If pOikemaLic.ProductID = "OKEParaflexLT" Then
                            GetOKELicenseType = 2
                        End If
                        If pOikemaLic.ProductID = "OKEParaflexLTEx" Then
                            GetOKELicenseType = 3
                        End If
                    Else
                        GetOKELicenseType = -2
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Function
    ''' <summary>
    ''' Same file lookup and codes as GetOKELicenseType, plus the support end date. It returns False
    ''' only when something throws, and then dSupportDate is left as passed.
    ''' </summary>
    Private Function GetOKELicenseInfo(ByRef iLicType As Integer, ByRef dSupportDate As Date) As Boolean
        Try

            Dim pOikemaLic As New OikemaMain.OikemaLic
            pOikemaLic.SilentMode = False
            iLicType = 0
            If My.Computer.FileSystem.FileExists(GetAppFolder() & "\OikemaEng.lic") Then
                If pOikemaLic.GetProductLicensed(GetAppFolder() & "\OikemaEng.lic") Then
                    iLicType = 1
                Else
                    iLicType = -1
                End If
            Else
                Dim strOKEParaflexLicFullPath As String = ""
                Dim strOKEParaflexLicDirectory As String = My.Application.Info.DirectoryPath
                If System.IO.File.Exists(strOKEParaflexLicDirectory + "\OKEParaflex.lic") Then
                    strOKEParaflexLicFullPath = strOKEParaflexLicDirectory + "\OKEParaflex.lic"
                Else
                    strOKEParaflexLicDirectory = My.Application.Info.DirectoryPath & "\..\"
                    If System.IO.File.Exists(strOKEParaflexLicDirectory + "\OKEParaflex.lic") Then
                        strOKEParaflexLicFullPath = strOKEParaflexLicDirectory + "\OKEParaflex.lic"
                    End If
                End If
                pOikemaLic.ProductToVerify = -1
                If pOikemaLic.GetProductLicensed(strOKEParaflexLicFullPath) Then
                    If pOikemaLic.ProductID = "OKEParaflexLT" Then
                        iLicType = 2
                    End If
                    If pOikemaLic.ProductID = "OKEParaflexLTEx" Then
                        iLicType = 3
                    End If
                Else
                    iLicType = -2
                End If
            End If
            dSupportDate = pOikemaLic.EndSupportDate
            pOikemaLic = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Two stages. First the host bitmask decides by level: level 0 needs bit 2, level 1 needs bit
    ''' 4 or bit 1, level 2 needs bit 8. Only if that fails is a licence file verified. Example: a
    ''' mask of 6 passes levels 0 and 1 but not level 2. A level with no Case, such as 3, goes
    ''' straight to the file check.
    ''' </summary>
    Private Function VerifyLicense(ByVal iType As Integer) As Boolean
        ' Reset on every call, so a success at one level never carries over into a later check at
        ' another level.
        m_bValidLicense = False
        'iType=0 Modifica parametri
        'iType=1 modifica geometria e movimento elementi ( Esecuzione Drill)
        'iType=2 Scrittura File *.src
        Try
            m_bValidLicense = False
            Dim iLicType As Integer = 0
            Try
                iLicType = m_cIZBaseApp.GetAddinLicenseType(1151)
            Catch ex As Exception
            End Try
            Dim iPoL As Integer
            iPoL = iLicType And 8
            Dim iPoS As Integer
            iPoS = iLicType And 4
            Dim iPT As Integer
            iPT = iLicType And 2
            Dim iPST As Integer
            iPST = iLicType And 1
            Select Case iType
                Case 0 'Modifica parametri
                    If iPT > 0 Then
                        m_bValidLicense = True
                    End If
                Case 1 ' modifica geometria e movimento elementi ( Esecuzione Drill)
                    If iPoS > 0 Or iPoS > 0 Or iPST > 0 Then
                        m_bValidLicense = True
                    End If
                Case 2 'Scrittura File *.src
                    If iPoL > 0 Then
                        m_bValidLicense = True
                    End If
            End Select

        Catch ex As Exception
        End Try

        If Not m_bValidLicense Then
            Try
                Dim pOikemaLic As New OikemaMain.OikemaLic
                Dim sense As Long
                Dim rif As Long
                pOikemaLic.SilentMode = False
                If My.Computer.FileSystem.FileExists(GetAppFolder() + "\OikemaEng.lic") Then

                    ' The file result is accepted only when sense minus rif equals the fixed
                    ' constant; any other difference leaves the licence invalid.
                    sense = pOikemaLic.verifyOKELicense(GetAppFolder() + "\OikemaEng.lic", "", rif)
                    If sense - rif <> 90929500 Then
                        m_bValidLicense = False
                    Else
                        m_bValidLicense = True
                    End If
                    pOikemaLic = Nothing
                    If Not m_bValidLicense Then
                        ' This throw is caught by the empty Catch of the enclosing Try, so it only
                        ' ends the file stage; the outcome is m_bValidLicense staying False.
                        Throw New System.ApplicationException("License not found !")
                    End If
                Else

                    ' Unlike the first file, this one is passed as a bare file name together with
                    ' the requested level, so the licence object receives the level as well.
                    sense = pOikemaLic.verifyOKEParaflexLicense("OKEParaflex.lic", iType, rif)
                    If sense - rif <> 90929500 Then
                        m_bValidLicense = False
                    Else
                        m_bValidLicense = True
                    End If
                    pOikemaLic = Nothing
                    If Not m_bValidLicense Then
                        Throw New System.ApplicationException("License not found !")
                    End If

                End If
            Catch ex As Exception
            End Try

        End If
        ' The same value is stored in m_bValidLicense, and the gated methods in this class read
        ' the field rather than this return value.
        Return m_bValidLicense
    End Function
    ''' <summary>
    ''' A generic panel is a compound shape whose first variable component has a name variable
    ''' starting with "PanelGeneric". StartsWith is case-sensitive, so other casing is not
    ''' recognised.
    ''' </summary>
    Private Function IsShapeAGenericPanel(objShape As Object) As Boolean
        Dim iReturnCode As Boolean = False
        If objShape.Type = eyeShapeTypes.triCompoundShape Then
            If objShape.Components(eyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim CompVariable As Object
                CompVariable = objShape.Components(eyeShapeComponentTypes.triVariable).Item(1)
                If CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value.ToString.StartsWith("PanelGeneric") Then
                    iReturnCode = True
                Else
                End If
            Else
            End If
        Else
        End If

        Return iReturnCode
    End Function
    ''' <summary>
    ''' Same test as the generic-panel check but with the "PROPanel" prefix. Group shapes always
    ''' fail here, which is what lets the cabinet test claim group shapes named PROPanelXT.
    ''' </summary>
    Private Function IsShapeAPanel(objShape As Object) As Boolean
        Dim iReturnCode As Boolean = False
        If objShape.Type = eyeShapeTypes.triCompoundShape Then
            If objShape.Components(eyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim CompVariable As Object
                CompVariable = objShape.Components(eyeShapeComponentTypes.triVariable).Item(1)
                If CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value.ToString.StartsWith("PROPanel") Then
                    iReturnCode = True
                Else
                End If
            Else
            End If
        Else
        End If

        Return iReturnCode
    End Function
    ''' <summary>
    ''' Compares the first variable's name for exact equality, with no shape-type test, so any shape
    ''' whose first variable has that name qualifies.
    ''' </summary>
    Private Function IsHWComponent(objShape As Object) As Boolean
        Dim iReturnCode As Boolean = False
        If objShape.Components(eyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim CompVariable As Object
            CompVariable = objShape.Components(eyeShapeComponentTypes.triVariable).Item(1)
            If CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value = "HWComponent" Then
                iReturnCode = True
            End If
        End If

        Return iReturnCode
    End Function
    ''' <summary>
    ''' Same exact-name test with "HWAssembly". Callers use it both to classify elements and to gate
    ''' the hardware-type read.
    ''' </summary>
    Private Function IsAssemblyHW(objShape As Object) As Boolean
        Dim iReturnCode As Boolean = False
        If objShape.Components(eyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim CompVariable As Object
            CompVariable = objShape.Components(eyeShapeComponentTypes.triVariable).Item(1)
            If CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value = "HWAssembly" Then
                iReturnCode = True
            End If
        End If
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Reads the first numeric variable of the first variable component as the hardware kind and
    ''' returns 0 when any step throws.
    ''' </summary>
    Private Function GetTypeOfHardware(objAss As Object) As Integer
        Dim iReturnCode As Integer = 0
        Try
            Dim compVariable As Object
            compVariable = objAss.Components(eyeShapeComponentTypes.triVariable).item(1)
            iReturnCode = compVariable.Variable(eyeVariableComponentVariables.triNumber, 1).Value
        Catch ex As Exception
        End Try
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Requires a group shape whose first variable name is one of four fixed names. Compound shapes
    ''' never qualify, even with the same names.
    ''' </summary>
    Private Function IsCabinetAssembly(objShape As Object) As Boolean
        Dim iReturnCode As Boolean = False
        If objShape.type = eyeShapeTypes.triGroupShape Then
            If objShape.Components(eyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim CompVariable As Object
                CompVariable = objShape.Components(eyeShapeComponentTypes.triVariable).Item(1)
                If CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value = "OkeCabinet" Then
                    iReturnCode = True
                ElseIf CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value = "AngularCabinet" Then
                    iReturnCode = True
                ElseIf CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value = "AngularAssembly" Then
                    iReturnCode = True
                ElseIf CompVariable.Variable(eyeVariableComponentVariables.triName, 1).Value = "PROPanelXT" Then
                    iReturnCode = True
                End If
            End If
        End If
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Chooses a strategy by host version. Below 21, or at 21 when the application value is INOVATE
    ''' in any case, it maps the element by selecting it through ICAPI and reading the first
    ''' selected tree shape. Newer hosts look the element's id up under the first child of the page
    ''' root. Val ignores trailing text, so "20.1" reads as 20, and a non-numeric version reads as 0
    ''' and takes the selection path.
    ''' </summary>
    Private Function XformIZElementToTShape(objPage As Object, cIZElem As IZElement) As Object
        Dim strVersion As String = objPage.application.version
        Dim strAppValue As String = objPage.application.value
        If Val(strVersion) < 21 Or (strAppValue.ToUpper = "INOVATE" And Val(strVersion) = 21) Then
            ' The user's current tree-shape selection is captured before it is replaced, so it can
            ' be added back once the mapping is read.
            Dim pSelElem As Object = objPage.SelectedItems(eyeSelectedItemsTypes.triTreeShape)
            Dim SelObj As IZSceneDoc
            Dim SelMgr As IZSelectionMgr
            SelObj = cIZElem.Application.ActiveDoc
            SelMgr = SelObj.SelectionMgr
            SelMgr.RemoveAllFromSelection()
            SelMgr.AddElementToSelection(cIZElem, True)
            ' The element was made the only selection just before, so item 1 of the tree-shape
            ' collection is its tree shape.
            XformIZElementToTShape = objPage.SelectedItems(eyeSelectedItemsTypes.triTreeShape).Item(1) ' need to change Item if SelectedItem collection contains > 1 objects.
            objPage.ClearSelectedItems()
            If Not pSelElem Is Nothing Then
                Dim iCount As Integer = pSelElem.count
                Dim i As Integer
                For i = 1 To iCount
                    ' The saved selection is re-added one item at a time with the add action; the
                    ' collection is indexed from 1.
                    objPage.SelectItem(pSelElem.item(i), eyeSelectActionType.triSelectAdd)
                Next
            End If
        Else
            Dim lID As Long = cIZElem.Id
            ' The element's id is passed to LookupTreeShape on the first child of the page root;
            ' the selection is not touched on this path.
            XformIZElementToTShape = objPage.shape.childshapes.item(1).LookupTreeShape(lID)
        End If

    End Function
    ''' <summary>
    ''' dblOverDim is filled in place and must already hold three elements. Exceptions are
    ''' swallowed, so a missing or unreadable set leaves the outputs as passed and gives False.
    ''' </summary>
    Private Function GetPanelAttributes(cIZelem As IZElement, ByRef iSensovena As Integer, ByRef strCode As String, ByRef strMaterial As String, ByRef dblOverDim As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        'controlla prima se hanno attributi OKE e se ce li hanno rimuovili 
        'e sposta la lista dei cutting sotto
        Try
            If Not cIZelem Is Nothing Then
                Dim pAttributeMgr As IZAttributeMgr
                pAttributeMgr = cIZelem.AttributeMgr
                Dim pAttributeSet As IZAttributeSet
                pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanello")
                If Not pAttributeSet Is Nothing Then
                    strMaterial = GetAttrib(pAttributeSet, "Material")
                    strCode = GetAttrib(pAttributeSet, "MaterialType")
                    ' Val reads the leading number of the attribute text, so "2" gives 2 and
                    ' non-numeric text gives 0.
                    iSensovena = Val(GetAttrib(pAttributeSet, "GrainDirection"))
                    ' The attribute value is converted implicitly to Double; text that cannot be
                    ' converted throws, the Catch swallows it, and False is returned with the
                    ' earlier outputs already written.
                    dblOverDim(0) = GetAttrib(pAttributeSet, "OverDimValueL")
                    dblOverDim(1) = GetAttrib(pAttributeSet, "OverDimValueH")
                    dblOverDim(2) = GetAttrib(pAttributeSet, "OverDimValueS")

                    iReturnCode = True

                End If
            End If
        Catch ex As Exception
        End Try
        Return iReturnCode

    End Function
    ''' <summary>
    ''' Writes IDBorderRef only into an existing OKEPanello set and never creates one. A missing
    ''' set, or any failure, returns False.
    ''' </summary>
    Private Function SetPanelBorderSide(cIZelem As IZElement, iIndex As Integer) As Boolean
        Dim iReturnCode As Boolean
        Dim pAttributeSet As IZAttributeSet = Nothing
        Try
            If Not cIZelem Is Nothing Then
                Dim pAttributeMgr As IZAttributeMgr
                pAttributeMgr = cIZelem.AttributeMgr
                Try
                    pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanello")
                Catch ex As Exception

                End Try

                If Not pAttributeSet Is Nothing Then
                    SetAttrib(pAttributeSet, "IDBorderRef", iIndex)
                    iReturnCode = True
                    GoTo Uscita
                End If
            End If
        Catch ex As Exception
            iReturnCode = False
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Missing element, missing set and read errors all give 0, the same as a stored reference of
    ''' 0.
    ''' </summary>
    Private Function GetPanelBorderSide(cIZelem As IZElement) As Integer
        Dim iBorderSide As Integer = 0
        Dim pAttributeSet As IZAttributeSet
        Dim pAttributeMgr As IZAttributeMgr
        Try
            If Not cIZelem Is Nothing Then
                pAttributeMgr = cIZelem.AttributeMgr
                pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanello")
                If Not pAttributeSet Is Nothing Then
                    iBorderSide = Val(GetAttrib(pAttributeSet, "IDBorderRef"))
                End If
            End If
        Catch ex As Exception
        End Try
        Return iBorderSide
    End Function
    ''' <summary>
    ''' Generic-panel version of SetPanelBorderSide, working on the OKEPanelloGeneric set with the
    ''' same rules.
    ''' </summary>
    Private Function SetGenericPanelBorderSide(cIZelem As IZElement, iIndex As Integer) As Boolean
        Dim iReturnCode As Boolean
        Dim pAttributeSet As IZAttributeSet = Nothing
        Try
            If Not cIZelem Is Nothing Then
                Dim pAttributeMgr As IZAttributeMgr
                pAttributeMgr = cIZelem.AttributeMgr
                Try
                    pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanelloGeneric")
                Catch ex As Exception

                End Try

                If Not pAttributeSet Is Nothing Then
                    SetAttrib(pAttributeSet, "IDBorderRef", iIndex)
                    iReturnCode = True
                    GoTo Uscita
                End If
            End If
        Catch ex As Exception
            iReturnCode = False
        End Try
Uscita:
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Generic-panel version of GetPanelBorderSide, reading OKEPanelloGeneric and returning 0 on
    ''' any miss.
    ''' </summary>
    Private Function GetGenericPanelBorderSide(cIZelem As IZElement) As Integer
        Dim iBorderSide As Integer = 0
        Dim pAttributeSet As IZAttributeSet
        Dim pAttributeMgr As IZAttributeMgr
        Try
            If Not cIZelem Is Nothing Then
                pAttributeMgr = cIZelem.AttributeMgr
                pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanelloGeneric")
                If Not pAttributeSet Is Nothing Then
                    iBorderSide = Val(GetAttrib(pAttributeSet, "IDBorderRef"))
                End If
            End If
        Catch ex As Exception
        End Try
        Return iBorderSide
    End Function
    ''' <summary>
    ''' Creates the OKEPanello set when it is absent and writes all seven values into it. Any
    ''' exception is swallowed and True is assigned afterwards, so the result is True after every
    ''' run and does not report write failures.
    ''' </summary>
    Private Function SetPanelAttributes(cIZelem As IZElement, iSensovena As Integer, strCode As String, strMaterial As String, overDimension As Double(), bApplyTexture As Boolean) As Boolean
        'controlla prima se hanno attributi OKE e se ce li hanno rimuovili 
        'e sposta la lista dei cutting sotto

        Dim pAttributeSet As IZAttributeSet = Nothing
        SetPanelAttributes = False
        Dim pAttributeMgr As IZAttributeMgr
        Try
            pAttributeMgr = cIZelem.AttributeMgr
            Try
                pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanello")
            Catch ex As Exception

            End Try
            If pAttributeSet Is Nothing Then
                pAttributeSet = pAttributeMgr.CreateAttributeSet("OKEPanello")
            End If

            If Not pAttributeSet Is Nothing Then
                SetAttrib(pAttributeSet, "Material", strMaterial)
                SetAttrib(pAttributeSet, "MaterialType", strCode)
                SetAttrib(pAttributeSet, "ApplyTexture", bApplyTexture)
                ' Same decimal-point normalisation as the panel setters, so the stored text always
                ' uses "." whatever the current culture.
                SetAttrib(pAttributeSet, "OverDimValueL", overDimension(0).ToString.Replace(",", "."))
                SetAttrib(pAttributeSet, "OverDimValueH", overDimension(1).ToString.Replace(",", "."))
                SetAttrib(pAttributeSet, "OverDimValueS", overDimension(2).ToString.Replace(",", "."))
                SetAttrib(pAttributeSet, "GrainDirection", iSensovena)

            End If
        Catch ex As Exception
        End Try

        SetPanelAttributes = True

    End Function
    ''' <summary>
    ''' Generic-panel version of GetPanelAttributes with the same in-place rule for dblOverDim,
    ''' reading from OKEPanelloGeneric.
    ''' </summary>
    Private Function GetGenericPanelAttributes(cIZelem As IZElement, ByRef iSensovena As Integer, ByRef strCode As String, ByRef strMaterial As String, ByRef dblOverDim As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        'controlla prima se hanno attributi OKE e se ce li hanno rimuovili 
        'e sposta la lista dei cutting sotto
        Try
            If Not cIZelem Is Nothing Then
                Dim pAttributeMgr As IZAttributeMgr
                pAttributeMgr = cIZelem.AttributeMgr
                Dim pAttributeSet As IZAttributeSet
                pAttributeSet = pAttributeMgr.GetAttributeSet("OKEPanelloGeneric")
                If Not pAttributeSet Is Nothing Then
                    strMaterial = GetAttrib(pAttributeSet, "Material")
                    strCode = GetAttrib(pAttributeSet, "MaterialType")
                    iSensovena = Val(GetAttrib(pAttributeSet, "GrainDirection"))
                    dblOverDim(0) = GetAttrib(pAttributeSet, "OverDimValueL")
                    dblOverDim(1) = GetAttrib(pAttributeSet, "OverDimValueH")
                    dblOverDim(2) = GetAttrib(pAttributeSet, "OverDimValueS")

                    iReturnCode = True

                End If
            End If
        Catch ex As Exception
        End Try
        Return iReturnCode

    End Function
    ''' <summary>
    ''' Has no Try of its own, so mapping or manager errors reach the public caller, which rewraps
    ''' them. True only when at least one active border is read.
    ''' </summary>
    Private Function GetPanelBorderAttributes(cIZelem As IZElement, ByRef strCategories As String(), ByRef strMaterials As String(), ByRef strCodes As String(), ByRef dblTh As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        Dim oPage As Object = m_objApp.ActivePage
        Dim objTshape As Object = XformIZElementToTShape(oPage, cIZelem)
        If IsShapeAPanel(objTshape.instanceshape) Then
            Dim pPanelloEntity As New Pannello(cIZelem, objTshape.instanceshape)
            pPanelloEntity.GetPanelCoverBorderInfo(False)
            If pPanelloEntity.BordersCount > 0 Then
                ' The arrays get one element fewer than Borders and the loop stops at Length-2, so
                ' the last entry of Borders is never reported. For example, five entries give
                ' four-element arrays filled at indices 0 to 3. Array.Resize keeps existing
                ' contents and builds a new array when the caller passes Nothing.
                Array.Resize(Of String)(strCodes, pPanelloEntity.Borders.Length - 1)
                Array.Resize(Of Double)(dblTh, pPanelloEntity.Borders.Length - 1)
                Array.Resize(Of String)(strMaterials, pPanelloEntity.Borders.Length - 1)
                Array.Resize(Of String)(strCategories, pPanelloEntity.Borders.Length - 1)
                Dim i As Integer
                For i = 0 To pPanelloEntity.Borders.Length - 2
                    Try
                        Dim pBorder As Border
                        pBorder = pPanelloEntity.Borders(i)
                        If Not pBorder Is Nothing Then
                            ' Inactive borders leave their slots as they were after the resize:
                            ' earlier caller values, or Nothing and 0 in newly added slots.
                            If pBorder.IsActive Then
                                strMaterials(i) = pBorder.Materiale
                                strCategories(i) = pBorder.MaterialCategory
                                strCodes(i) = pBorder.MaterialType
                                dblTh(i) = pBorder.Thickness
                                iReturnCode = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

            End If
            ' Features are unsuppressed after reading, whether or not any border was found.
            pPanelloEntity.SetFeaturesSuppressedState(False)
        ElseIf IsShapeAGenericPanel(objTshape.instanceshape) Then
            Dim pPanelloEntity As New Generic(cIZelem, objTshape.instanceshape)
            pPanelloEntity.GetPanelCoverBorderInfo(False)
            If pPanelloEntity.BordersCount > 0 Then
                Array.Resize(Of String)(strCodes, pPanelloEntity.Borders.Length - 1)
                Array.Resize(Of Double)(dblTh, pPanelloEntity.Borders.Length - 1)
                Array.Resize(Of String)(strMaterials, pPanelloEntity.Borders.Length - 1)
                Array.Resize(Of String)(strCategories, pPanelloEntity.Borders.Length - 1)
                Dim i As Integer
                For i = 0 To pPanelloEntity.Borders.Length - 2
                    Try
                        Dim pBorder As Border
                        pBorder = pPanelloEntity.Borders(i)
                        If Not pBorder Is Nothing Then
                            If pBorder.IsActive Then
                                strMaterials(i) = pBorder.Materiale
                                strCategories(i) = pBorder.MaterialCategory
                                strCodes(i) = pBorder.MaterialType
                                dblTh(i) = pBorder.Thickness
                                iReturnCode = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

            End If
            pPanelloEntity.SetFeaturesSuppressedState(False)
        End If
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Always resizes both arrays to two elements, then looks up Cover_0 and Cover_1. A set that
    ''' exists makes the result True even if it is inactive; an inactive or missing set leaves its
    ''' slot unchanged. Example: an active Cover_0 and no Cover_1 fill only slot 0 and return True.
    ''' </summary>
    Private Function GetPanelCoverAttributes(cIZelem As IZElement, ByRef strCodes As String(), ByRef dblTh As Double()) As Boolean
        Dim iReturnCode As Boolean = False
        Array.Resize(Of String)(strCodes, 2)
        Array.Resize(Of Double)(dblTh, 2)
        Dim i As Integer
        For i = 0 To 1
            Try
                If Not cIZelem Is Nothing Then
                    Dim pAttributeMgr As IZAttributeMgr
                    pAttributeMgr = cIZelem.AttributeMgr
                    Dim pAttributeSet As IZAttributeSet
                    pAttributeSet = pAttributeMgr.GetAttributeSet("Cover_" & i)
                    If Not pAttributeSet Is Nothing Then
                        ' The attribute value is converted implicitly to Boolean; a value that
                        ' cannot be converted throws, and only this cover is skipped.
                        Dim bIsActive As Boolean = GetAttrib(pAttributeSet, "IsActive")
                        If bIsActive Then
                            strCodes(i) = GetAttrib(pAttributeSet, "MaterialType")
                            dblTh(i) = GetAttrib(pAttributeSet, "Thickness")
                        End If
                        iReturnCode = True
                    End If
                End If
            Catch ex As Exception
            End Try

        Next
        Return iReturnCode
    End Function
    ''' <summary>
    ''' Reads the rotation axis components and the angle from the shape's first position component
    ''' into the ByRef arguments; any failure reaches the orientation query's Catch.
    ''' </summary>
    Private Sub GetShapeRotation(shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim compPosition As Object = shape.Components(eyeShapeComponentTypes.triPosition).Item(1)
        RotX = compPosition.Variable(eyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = compPosition.Variable(eyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = compPosition.Variable(eyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = compPosition.Variable(eyePositionAndAnchorComponentVariables.triRotAngle).Value
    End Sub
    ''' <summary>
    ''' Returns the ApplDir value from the current user's registry key, or "" when the key is
    ''' absent. The licence-file paths are built by appending file names to this result.
    ''' </summary>
    Private Function GetAppFolder() As String
        Dim strAppFolder As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\OikemaEng")
        If Not regKey Is Nothing Then
            strAppFolder = regKey.GetValue("ApplDir")
        End If
        Return strAppFolder
    End Function
End Class
