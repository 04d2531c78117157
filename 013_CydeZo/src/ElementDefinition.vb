' Builds a comparable description of one CAD element so that identical elements can be found in a
' list. The description covers the element's kind, outline profile, mirroring, panel data,
' machined features, cut-in profiles and body faces. The constructor reads all of this once from
' the element interface and its late-bound shape, and dispatches on the shape kind to fill a panel
' object and the feature list; helper readers walk the shape history, the parent chain and sibling
' elements. GetElementEqual scans a list of definitions through IsElementEqual, which compares two
' definitions in a fixed order and stops at the first difference. SetNewCode assigns the code
' string for the group that was found.
Imports ICAOCommon
Imports interop.ValvaVik
Imports infragistics.win.ultrawingrid

''' <summary>
''' Instances read each other's private fields directly, which Visual Basic allows within one class,
''' so the comparison helpers work on any two definitions whichever instance runs them.
''' </summary>
Public Class ElementDefinition

#Region "PRIVATE Attributes"
    ''' <summary>
    ''' Kind chosen in the constructor: 1 standard panel, 2 generic panel, 3 curved panel, 4
    ''' moulding part, 5 any other shape. IsElementEqual refuses to match different kinds and picks
    ''' the per-kind comparison from this value. It stays 0 with the parameterless constructor or
    ''' when construction fails before the dispatch.
    ''' </summary>
    Private m_iTypeElement As Integer
    ''' <summary>
    ''' Set only by SetNewCode; until then Code returns Nothing.
    ''' </summary>
    Private m_strCodeElement As String
    Private m_strName As String
    Private m_strPathName As String
    ''' <summary>
    ''' Custom property value read by GetGARDENIA_ID, or an empty string when the property is
    ''' absent.
    ''' </summary>
    Private m_strOKEID As String
    ''' <summary>
    ''' Starts at 1 in the element constructor and at 0 with the parameterless one; nothing in this
    ''' class changes it afterwards.
    ''' </summary>
    Private m_iQuantity As Integer
    ''' <summary>
    ''' At most one of these three panel objects is filled, matching m_iTypeElement 1, 2 or 3; the
    ''' comparer reads only the one for the shared kind.
    ''' </summary>
    Private m_cPanelStd As GARDENIAPannello.Pannello
    Private m_cPanelGen As GARDENIAPannello.Generic
    Private m_cPanelCrv As GARDENIAPannello.Curved

    '-----Added 03/10/2019
    Private m_strIShapeProfile As String            'Stringa descrittiva del profilo dell'elemento
    ''' <summary>
    ''' Encoded sweep path, filled only for moulding parts and compared only when both elements are
    ''' of that kind.
    ''' </summary>
    Private m_strIShapePathProfile As String        '
    ''' <summary>
    ''' Built by getMirrorData with one flag per level, the element first and then each ancestor;
    ''' comparison uses only the parity of its '1' characters.
    ''' </summary>
    Private m_strPartMirrorData As String           'Stringa che caratterizza se il pezzo è Mirrato o no
    ''' <summary>
    ''' One encoded profile per sibling profile part whose name starts with this element's name. It
    ''' is an empty array when there are none and stays Nothing for moulding parts, which never fill
    ''' it.
    ''' </summary>
    Private m_strPartProfileIncisioni() As String   'Stringa Che caratterizz se il profilo è attraversato da incisioni, normalmente di layer testo
    '-----------
    Private m_cFeatures As ArrayList                '----Class PanelFeature declared for EyeTypes enumerations (E.g. EyeTypes.triHolePart, EyeTypes.triMultiHolePart)

    ''' <summary>
    ''' Nearest ancestor shape recognised as the main cabinet assembly, or Nothing; GetElementEqual
    ''' compares it by reference when bAllElements is False.
    ''' </summary>
    Private m_objTShapeCabinet As Object
    ''' <summary>
    ''' Kept so VerifyDifferencesBetweenFaces can reach the solid body of each element.
    ''' </summary>
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' Page of the element's shape. It must be set before getMirrorData and GetIncisioni run, since
    ''' both convert IZElement objects to shapes through it.
    ''' </summary>
    Private m_objICpage As Object
    '---------

    Private Class PanelFeature
        ''' <summary>
        ''' Feature category set by populateFeatureList: 1 multi-hole component, 2 single turned
        ''' hole, 3 other extruded or turned cut, 4 general sweep cut.
        ''' </summary>
        Public m_iType As Integer
        Public m_dPosX As Double
        Public m_dPosY As Double
        Public m_dPosZ As Double
        ''' <summary>
        ''' Rotation values come from the whole owning shape, not from the feature, so every feature
        ''' of one element carries the same rotation.
        ''' </summary>
        Public m_dRotX As Double
        Public m_dRotY As Double
        Public m_dRotZ As Double
        Public m_dRotAngle As Double
        ''' <summary>
        ''' Tool number read from number variable 1 of the feature's variable component; it stays 0
        ''' for cuts that have no variables.
        ''' </summary>
        Public m_lIDTool As Integer
        Public m_iHoleType As Integer '0==cilindro 1==cono invertito 2==cono
        Public m_dDiam As Double
        ''' <summary>
        ''' The incline values are read only for non-cylindrical holes: m_dDiamInc for any non-zero
        ''' hole type, m_dLenInc for types 1 and 3, m_dAngInc for types 2 and up. Otherwise they
        ''' stay 0 and still take part in the comparison.
        ''' </summary>
        Public m_dDiamInc As Double
        Public m_dAngInc As Double
        Public m_dLenInc As Double
        Public m_dDepth As Double
        Public m_dEndAngle As Double
        ''' <summary>
        ''' Counts are declared Double and compared exactly in IsElementEqual.
        ''' </summary>
        Public m_iNumRows As Double
        Public m_iNumCols As Double
        Public m_iNumHoles As Double
        Public m_bAllHoleLength As Boolean
        Public m_dDist As Double
        '----Custom Profile without any hole
        Public m_strCustomProfile As String
        ''' <summary>
        ''' Sweep path encoding, filled only for category 4 features.
        ''' </summary>
        Public m_strPathProfile As String
        '---------
    End Class

#End Region


#Region "PUBLIC Properties"

    ''' <summary>
    ''' The element constructor starts it at 1; callers set it directly.
    ''' </summary>
    Property Quantity As Integer
        Get
            Return m_iQuantity
        End Get
        Set(ByVal Value As Integer)
            m_iQuantity = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cabinet ancestor found at construction, not the element's own shape.
    ''' </summary>
    ReadOnly Property TShapeAssembly As Object
        Get
            Return m_objTShapeCabinet
        End Get
    End Property

    ReadOnly Property Code As String
        Get
            Return m_strCodeElement
        End Get
    End Property

    ReadOnly Property Name As String
        Get
            Return m_strName
        End Get
    End Property

    ReadOnly Property OKEID As String
        Get
            Return m_strOKEID
        End Get
    End Property

    ''' <summary>
    ''' Slash-separated chain of names from the root down to the element, built by GetShapePathName.
    ''' </summary>
    ReadOnly Property PathName As String
        Get
            Return m_strPathName
        End Get
    End Property

#End Region

#Region "PUBLIC Methods"

    ''' <summary>
    ''' Builds the code as prefix, padded counter, suffix. The loop bound is taken once from the
    ''' counter's text length, so a one-character strFill pads to three characters. For example,
    ''' iCnt 7 gives "7", the loop runs for 1 and 2, and the result is "007"; iCnt 42 runs once and
    ''' gives "042"; iCnt 1234 does not loop. With strPre "A-" and an empty strPost, the code
    ''' becomes "A-007". An empty strFill leaves the counter unpadded.
    ''' </summary>
    Public Sub SetNewCode(ByVal iCnt As Integer, ByVal strPre As String, ByVal strPost As String, ByVal strFill As String)
        ' Assigning the Integer to a String field converts the counter to its decimal text.
        m_strCodeElement = iCnt
        If strFill <> "" Then
            ' A strFill longer than one character is prepended whole on each pass, so the result
            ' can exceed three characters.
            For i As Integer = m_strCodeElement.Length To 2
                m_strCodeElement = strFill & m_strCodeElement
            Next
        End If
        m_strCodeElement = strPre & m_strCodeElement & strPost

    End Sub

    ''' <summary>
    ''' Returns the first entry of cArrayElDef that IsElementEqual accepts, or Nothing when the list
    ''' is Nothing, empty or has no match. With bAllElements True any equal entry wins. With False,
    ''' an equal entry counts only if it has the same cabinet assembly object as cElDefToVerify, and
    ''' otherwise the scan goes on. The difference code from IsElementEqual is discarded.
    ''' </summary>
    Public Function GetElementEqual(ByVal cArrayElDef As ArrayList, ByVal cElDefToVerify As ElementDefinition, ByVal bAllElements As Boolean) As ElementDefinition
        Dim cElDef As ElementDefinition = Nothing
        'bAllElements mean that I look for equal Elements for base quaitation commesse.
        'For Articolo.this parameter must be false, so I haven't to check if elements come from the same assembly
        If cArrayElDef IsNot Nothing Then
            For i As Integer = 0 To cArrayElDef.Count - 1
                ' Entries must be ElementDefinition objects; any other type makes CType throw out
                ' of this method.
                Dim cElementToComp As ElementDefinition = CType(cArrayElDef(i), ElementDefinition)
                Dim iDiff As Integer = 0
                If IsElementEqual(cElementToComp, cElDefToVerify, iDiff) Then
                    'Both für singlr Element and singlePart
                    If bAllElements Then
                        cElDef = cElementToComp
                        Exit For
                    End If

                    'Only for Cabinet-Level
                    Try
                        ' Reference comparison, so equal elements under distinct cabinet instances
                        ' do not match; two Nothing cabinets count as the same.
                        If cElementToComp.TShapeAssembly Is cElDefToVerify.TShapeAssembly Then
                            cElDef = cElementToComp
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

        Return cElDef
    End Function

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Leaves every field at its default: there is no feature list, and Code, Name and the profile
    ''' strings are Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reads all comparison data once. objTShape is late-bound, and its instanceshape holds the
    ''' geometry and components. Any exception is swallowed, so the fields set so far keep their
    ''' values and the rest keep their defaults.
    ''' </summary>
    Public Sub New(ByVal cIZelm As IZElement, ByVal objTShape As Object)
        Try
            Dim objShape As Object = objTShape.instanceshape
            ' Runs before the element data is read, so TShapeAssembly is filled even when a later
            ' read fails.
            m_objTShapeCabinet = GetCabinetTShape(objTShape)
            m_strName = cIZelm.Name
            '---------
            m_cIZElement = cIZelm
            m_iQuantity = 1
            m_strOKEID = GetGARDENIA_ID(cIZelm)
            m_strPathName = GetShapePathName(cIZelm)
            ' Must come before getMirrorData and GetIncisioni, which resolve elements to shapes
            ' through this page.
            m_objICpage = objShape.page

            m_strPartMirrorData = getMirrorData(cIZelm)

            ' Kind checks run in this order and the first that succeeds sets m_iTypeElement; a
            ' shape matching none is treated as kind 5.
            If Utils.IsShapeAPanel(objShape) Then
                m_iTypeElement = 1      '1==Pannelli
                m_cPanelStd = New GARDENIAPannello.Pannello(cIZelm, objShape)
                ' Loads the cover and border data that the standard-panel comparer reads.
                m_cPanelStd.GetCoverBordersInfo()
                m_cFeatures = populateFeatureList(objShape)
                '-----Added 03/10/2019
                Dim objProfile As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                m_strIShapeProfile = setProfileString(objProfile)
                ' Cut-in profiles are collected for kinds 1, 2, 3 and 5, but not for moulding
                ' parts.
                m_strPartProfileIncisioni = GetIncisioni(cIZelm)

            ElseIf Utils.IsShapeAGenericPanel(objShape) Then
                m_iTypeElement = 2      '2==Pannelli Generici
                m_cPanelGen = New GARDENIAPannello.Generic(cIZelm, objShape)
                m_cPanelGen.GetCoverBordersInfo()
                m_cFeatures = populateFeatureList(objShape)

                '-----Added 03/10/2019
                Dim objProfile As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                m_strIShapeProfile = setProfileString(objProfile)
                m_strPartProfileIncisioni = GetIncisioni(cIZelm)

            ElseIf Utils.IsShapeACurvedPanel(objShape) Then
                m_iTypeElement = 3      '3==Pannelli Curvi
                ' Curved panels get no cover or border loading; their comparer checks only size.
                m_cPanelCrv = New GARDENIAPannello.Curved(cIZelm, objShape)
                m_cFeatures = populateFeatureList(objShape)

                '-----Added 03/10/2019
                Dim objProfile As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                m_strIShapeProfile = setProfileString(objProfile)
                m_strPartProfileIncisioni = GetIncisioni(cIZelm)
            ElseIf Utils.IsShapeAMouldingPart(objShape) Then
                m_iTypeElement = 4      '4==MouldingPart
                m_cFeatures = populateFeatureList(objShape)

                '-----Added 03/10/2019
                Dim objProfile As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                m_strIShapeProfile = setProfileString(objProfile)

                ' Moulding parts also encode the sweep path, so equal sections swept along
                ' different paths stay distinct.
                Dim objProfilePath As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Item(1).Profile
                m_strIShapePathProfile = setProfileString(objProfilePath)
            Else    'Added 09/10/2019 - Supports profile parts
                ' Fallback kind with no panel object; only profile, mirroring, features, cut-ins
                ' and faces are compared for it.
                m_iTypeElement = 5
                m_cFeatures = populateFeatureList(objShape)
                Dim objProfile As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                m_strIShapeProfile = setProfileString(objProfile)
                m_strPartProfileIncisioni = GetIncisioni(cIZelm)
            End If

        Catch ex As Exception

        End Try
    End Sub

    '-------Added 03/10/2019
    Private Function populateFeatureList(ByVal objShape As Object) As ArrayList
        ' Collects one PanelFeature per recognised cut in the shape's history. A history shape
        ' whose first variable component carries a matching name pair becomes a multi-hole record
        ' (1) or a single-hole record (2). Otherwise extruded or turned shapes become category 3
        ' and general sweeps category 4, each with an encoded outline. Any exception ends the scan
        ' and returns the features gathered so far, so the result is never Nothing.
        Dim cList As New ArrayList

        ' Scratch values reused by every pass; each record copies them right after they are read.
        Dim dPosX As Double, dPosY As Double, dPosz As Double
        Dim dRotX As Double, dRotY As Double, dRotZ As Double, dRotA As Double


        ' True once the history shape has been handled as a named hole component; while False, the
        ' geometric fallback below classifies the shape.
        Dim bIsAPanels As Boolean = False
        Try
            ' History collections are 1-based, so the loop covers items 2 to iHisCnt and does
            ' nothing when there are fewer than two shapes.
            Dim iHisCnt As Integer = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
            'Se è standard e gestito tramite ibis3.
            'Starts from 2nd History Shape because the first contains only "Situaz_pannello"
            For i As Integer = 2 To iHisCnt
                'Startes from 2nd HistoryShape, First is useless cause it contains only the "Situaz_panello" definition info
                Dim objFirsthole As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(i)
                bIsAPanels = False
                If objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    Dim objHoleVariable As Object = objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                    ' Name variables 0 and 1 of the first variable component identify the
                    ' component that produced this history shape.
                    If objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" And _
              objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).value = "MHoleComponent" Then
                        bIsAPanels = True
                        Dim cElement As New PanelFeature
                        Utils.GetShapePosition(objFirsthole, dPosX, dPosY, dPosz)
                        ' Rotation is read from the owning shape, not from the history shape.
                        Utils.GetShapeRotation(objShape, dRotX, dRotY, dRotZ, dRotA)

                        cElement.m_iType = 1
                        cElement.m_dPosX = dPosX
                        cElement.m_dPosY = dPosY
                        cElement.m_dPosZ = dPosz
                        cElement.m_dRotX = dRotX
                        cElement.m_dRotY = dRotY
                        cElement.m_dRotZ = dRotZ
                        cElement.m_dRotAngle = dRotA
                        cElement.m_lIDTool = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).value
                        '-------

                        cElement.m_iNumCols = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).value
                        cElement.m_iNumRows = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17).value
                        cElement.m_iNumHoles = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 28).value
                        ' When number variable 19 is non-zero, alternate variables replace the
                        ' hole count and, further down, the distance; the value is used as a
                        ' Boolean, so any non-zero number selects them.
                        If objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).value Then
                            cElement.m_iNumHoles = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).value
                        End If
                        cElement.m_iHoleType = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).value
                        cElement.m_dDiam = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).value
                        cElement.m_dDepth = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).value
                        If cElement.m_iHoleType <> 0 Then
                            cElement.m_dDiamInc = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 23).value
                            If cElement.m_iHoleType = 1 Or cElement.m_iHoleType = 3 Then
                                cElement.m_dLenInc = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 24).value
                            End If
                            If cElement.m_iHoleType >= 2 Then
                                cElement.m_dAngInc = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).value
                            End If
                        End If
                        cElement.m_dEndAngle = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 26).value
                        cElement.m_dDist = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 27).value
                        If objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).value Then
                            cElement.m_dDist = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).value
                        End If
                        cList.Add(cElement)
                    ElseIf (objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).value = "JalsarioEng" And objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).value = "Hole") Or _
                        (objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).value = "IPRODrill" And objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).value = "PRODrillHole") Then
                        ' Only turned shapes are taken as single holes. A hole-named extrusion
                        ' leaves bIsAPanels False and is recorded by the fallback as category 3.
                        If objFirsthole.Type = DordaTra.EyeShapeTypes.triTurnShape Then
                            bIsAPanels = True
                            ' The diameter is read first so that Continue For can drop a
                            ' zero-diameter hole. That skips the rest of the pass, including the
                            ' fallback, so no feature is recorded for it.
                            Dim dDealDiam As Double = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).value
                            '*********Deal Diam Equal to 0.
                            If dDealDiam = 0 Then Continue For
                            '****************
                            Dim cElement As New PanelFeature
                            Utils.GetShapePosition(objFirsthole, dPosX, dPosY, dPosz)
                            Utils.GetShapeRotation(objShape, dRotX, dRotY, dRotZ, dRotA)


                            cElement.m_iType = 2
                            cElement.m_dPosX = dPosX
                            cElement.m_dPosY = dPosY
                            cElement.m_dPosZ = dPosz
                            cElement.m_dRotX = dRotX
                            cElement.m_dRotY = dRotY
                            cElement.m_dRotZ = dRotZ
                            cElement.m_dRotAngle = dRotA
                            cElement.m_lIDTool = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).value
                            cElement.m_dDiam = dDealDiam
                            '-------

                            cElement.m_iHoleType = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).value
                            cElement.m_dDepth = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).value
                            If cElement.m_iHoleType <> 0 Then
                                cElement.m_dDiamInc = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 23).value
                                If cElement.m_iHoleType = 1 Or cElement.m_iHoleType = 3 Then
                                    cElement.m_dLenInc = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 24).value
                                End If
                                If cElement.m_iHoleType >= 2 Then
                                    cElement.m_dAngInc = objHoleVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).value
                                End If
                            End If

                            cList.Add(cElement)
                        End If
                    End If
                End If
                ' Fallback for history shapes without a recognised hole component, including those
                ' with no variables at all; shapes of other types add nothing.
                If Not bIsAPanels Then
                    If objFirsthole.Type = DordaTra.EyeShapeTypes.triExtrudeShape Or objFirsthole.Type = DordaTra.EyeShapeTypes.triTurnShape Then
                        Dim cElement As New PanelFeature
                        Utils.GetShapePosition(objFirsthole, dPosX, dPosY, dPosz)
                        Utils.GetShapeRotation(objShape, dRotX, dRotY, dRotZ, dRotA)

                        cElement.m_iType = 3
                        cElement.m_dPosX = dPosX
                        cElement.m_dPosY = dPosY
                        cElement.m_dPosZ = dPosz
                        cElement.m_dRotX = dRotX
                        cElement.m_dRotY = dRotY
                        cElement.m_dRotZ = dRotZ
                        cElement.m_dRotAngle = dRotA
                        ' Depth comes from the geometry here, not from a variable.
                        cElement.m_dDepth = Utils.getHoleDepth(objFirsthole)
                        '-------
                        If objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                            ' The tool number is taken only when the cut carries variables;
                            ' otherwise it stays 0.
                            Dim objVariable As Object = objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                            cElement.m_lIDTool = objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).value
                        End If

                        ' The cut outline is encoded so that cuts of equal size but different
                        ' shape compare as different.
                        Dim objProfile As Object = objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                        cElement.m_strCustomProfile = setProfileString(objProfile)

                        cList.Add(cElement)
                    ElseIf objFirsthole.Type = DordaTra.EyeShapeTypes.triGeneralSweepShape Then
                        Dim cElement As New PanelFeature

                        Utils.GetShapePosition(objFirsthole, dPosX, dPosY, dPosz)
                        Utils.GetShapeRotation(objShape, dRotX, dRotY, dRotZ, dRotA)

                        cElement.m_iType = 4
                        cElement.m_dPosX = dPosX
                        cElement.m_dPosY = dPosY
                        cElement.m_dPosZ = dPosz
                        cElement.m_dRotX = dRotX
                        cElement.m_dRotY = dRotY
                        cElement.m_dRotZ = dRotZ
                        cElement.m_dRotAngle = dRotA
                        cElement.m_dDepth = Utils.getHoleDepth(objFirsthole)
                        '-------
                        If objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                            Dim objVariable As Object = objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                            cElement.m_lIDTool = objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).value
                        End If
                        '-------
                        Dim objProfile As Object = objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
                        cElement.m_strCustomProfile = setProfileString(objProfile)

                        ' Sweep cuts also carry their path encoding, compared together with the
                        ' outline.
                        Dim objProfilePath As Object = objFirsthole.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Item(1).Profile
                        cElement.m_strPathProfile = setProfileString(objProfilePath)

                        cList.Add(cElement)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try


        Return cList
    End Function

    'Aggiunta 05/10/2019 - Permette di creare il profilo come l'elemento equivalente della distinta.
    Private Function setProfileString(ByVal objProfile As Object) As String
        ' Encodes a sketch profile as text. Paths that are construction, infinite construction or
        ' reference geometry are left out. For each remaining path, each curve j adds its type and
        ' six values: start X and Y from point j-1, end X and Y from point j, and the third
        ' variable at j-1 and j. Each value is rounded to two decimals and followed by "_". A
        ' profile with no usable paths gives "".
        Dim sProfile As String = ""
        ' Components and Curves are 1-based, while point indexes in Variable start at 0, so curve
        ' j spans points j-1 and j.
        For i As Integer = 1 To objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            Dim objPath As Object = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(i)
            If objPath.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And objPath.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction _
                 And objPath.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Then
                For j As Integer = 1 To objPath.Curves.Count
                    Dim dStartX As Double = objPath.Variable(1, j - 1).Value
                    Dim dStartY As Double = objPath.Variable(2, j - 1).Value
                    Dim dEndX As Double = objPath.Variable(1, j).Value
                    Dim dEndY As Double = objPath.Variable(2, j).Value
                    Dim dArcX As Double = objPath.Variable(3, j - 1).Value
                    Dim dArcY As Double = objPath.Variable(3, j).Value
                    ' Example: a curve of type t from (0, 0) to (100.004, 50) with third values 0
                    ' and 0 adds "t_0_0_100_50_0_0_". The same outline drawn in a different curve
                    ' order or from another start point gives a different string.
                    sProfile = sProfile & CType(objPath.Curves.Item(j), Object).type & "_"
                    ' Doubles are concatenated with the current culture's number format, so
                    ' strings made under different decimal separators do not compare equal.
                    sProfile = sProfile & Math.Round(dStartX, 2) & "_"
                    sProfile = sProfile & Math.Round(dStartY, 2) & "_"
                    sProfile = sProfile & Math.Round(dEndX, 2) & "_"
                    sProfile = sProfile & Math.Round(dEndY, 2) & "_"
                    sProfile = sProfile & Math.Round(dArcX, 2) & "_"
                    sProfile = sProfile & Math.Round(dArcY, 2) & "_"
                Next
            End If
        Next

        Return sProfile
    End Function

    ''' <summary>
    ''' Compares two definitions step by step and stops at the first difference, reporting through
    ''' iIDDifference which check failed. The codes are 1 for kind or mirroring, 2 for outline, 4
    ''' for moulding path, negative values and 30 from the panel comparers, 100 to 104 for features,
    ''' and 110 or 111 for cut-ins. The result is True only when every stage passes and
    ''' VerifyDifferencesBetweenFaces reports no difference. Only the two arguments are read, never
    ''' Me.
    ''' </summary>
    Private Function IsElementEqual(ByVal cElDef As ElementDefinition, ByVal cElDefToVerify As ElementDefinition, ByRef iIDDifference As Integer) As Boolean
        ' Used only as the constant True in the Xor toggles below.
        Dim bEqual As Boolean = True

        Dim isEqual As Boolean = False
        If cElDef.m_iTypeElement <> cElDefToVerify.m_iTypeElement Then
            iIDDifference = 1 'Different Type of Elmenents => ID = Partnumer.
            isEqual = False
            GoTo EndMethod
        End If

        'Aggiunto 02/10/2019 - Le quote vengono salvate come sono nel disegno eseguito, quindi al fine di identificare un profilo
        'diverso basta verificare se la stringa che lo codifica per entrambi gli elementi è differente. In questo caso la quotazione della distinta li conteggerà come
        'codici diversi.
        If cElDef.m_strIShapeProfile <> cElDefToVerify.m_strIShapeProfile Then
            iIDDifference = 2
            isEqual = False
            GoTo EndMethod
        End If

        'Aggiunto 03/10/2019 -  Aggiunta di una stringa al fine di definire codici per quegli elementi speculari.
        Dim bIsMirrored As Boolean = False
        Dim bIsMirroredToVerify As Boolean = False
        ' Each '1' flips the flag, so only parity counts: "100" gives True and "101" gives False,
        ' which means an element mirrored at two levels matches an unmirrored one.
        For i As Integer = 0 To cElDef.m_strPartMirrorData.Length - 1
            If cElDef.m_strPartMirrorData.Chars(i) = "1" Then bIsMirrored = bIsMirrored Xor bEqual
        Next
        For i As Integer = 0 To cElDefToVerify.m_strPartMirrorData.Length - 1
            If cElDefToVerify.m_strPartMirrorData.Chars(i) = "1" Then bIsMirroredToVerify = bIsMirroredToVerify Xor bEqual
        Next
        If bIsMirrored <> bIsMirroredToVerify Then
            iIDDifference = 1
            isEqual = False
            GoTo EndMethod
        End If

        Select Case cElDef.m_iTypeElement
            Case 1      'Pannelli Standard
                If Not IsPanelStdEqual(cElDef.m_cPanelStd, cElDefToVerify.m_cPanelStd, iIDDifference) Then
                    isEqual = False
                    GoTo EndMethod
                End If
            Case 2      'Pannelli Generici
                If Not IsPanelGenEqual(cElDef.m_cPanelGen, cElDefToVerify.m_cPanelGen, iIDDifference) Then
                    isEqual = False
                    GoTo EndMethod
                End If
            Case 3      'Pannelli Curvi
                If Not IsPanelCrvEqual(cElDef.m_cPanelCrv, cElDefToVerify.m_cPanelCrv, iIDDifference) Then
                    isEqual = False
                    GoTo EndMethod
                End If
            Case 4      'MouldingPart
                If cElDef.m_strIShapePathProfile <> cElDefToVerify.m_strIShapePathProfile Then
                    iIDDifference = 4
                    isEqual = False
                    GoTo EndMethod
                End If
            ' No kind-specific data for kind 5; comparison goes on with the features.
            Case 5
        End Select

        'Deal with Panel Features
        'A First differentiation may be more of the number of feature the A Panel has. So this parameters cna be treated as unique
        If cElDef.m_cFeatures.Count <> cElDefToVerify.m_cFeatures.Count Then
            ' Different feature counts end the comparison at once; cut-ins and faces are then not
            ' examined.
            iIDDifference = 100
            isEqual = False
        Else
            ' Counts the features of cElDef that find at least one equal feature in the other
            ' list. Each feature searches the whole other list on its own, and the inner loop
            ' stops at its first match.
            Dim iFinalCnt As Object = 0
            'Placed as first parameter cause iStep verify always a count of Features until this value don't reach Count Value
            For i As Integer = 0 To cElDef.m_cFeatures.Count - 1
                Dim cFeature As PanelFeature = cElDef.m_cFeatures(i)
                For j As Integer = 0 To cElDefToVerify.m_cFeatures.Count - 1
                    Dim cFeatureToVerify As PanelFeature = cElDefToVerify.m_cFeatures(j)
                    ' Position and rotation are compared after rounding to two decimals, so 10.004
                    ' and 10.001 both become 10 and agree; all the other feature values below are
                    ' compared exactly.
                    If Math.Round(cFeature.m_dPosX, 2) <> Math.Round(cFeatureToVerify.m_dPosX, 2) Or _
                        Math.Round(cFeature.m_dPosY, 2) <> Math.Round(cFeatureToVerify.m_dPosY, 2) Or _
                        Math.Round(cFeature.m_dPosZ, 2) <> Math.Round(cFeatureToVerify.m_dPosZ, 2) Then
                        ' iIDDifference keeps the code of the last candidate that failed, but the
                        ' outcome depends only on iFinalCnt.
                        iIDDifference = 101
                    ElseIf Math.Round(cFeature.m_dRotX, 2) <> Math.Round(cFeatureToVerify.m_dRotX, 2) Or _
                        Math.Round(cFeature.m_dRotY, 2) <> Math.Round(cFeatureToVerify.m_dRotY, 2) Or _
                        Math.Round(cFeature.m_dRotZ, 2) <> Math.Round(cFeatureToVerify.m_dRotZ, 2) Or _
                        Math.Round(cFeature.m_dRotAngle, 2) <> Math.Round(cFeatureToVerify.m_dRotAngle, 2) Then
                        iIDDifference = 102
                    ElseIf cFeature.m_bAllHoleLength <> cFeatureToVerify.m_bAllHoleLength Or _
                   cFeature.m_dAngInc <> cFeatureToVerify.m_dAngInc Or _
                   cFeature.m_dDepth <> cFeatureToVerify.m_dDepth Or _
                   cFeature.m_dDiam <> cFeatureToVerify.m_dDiam Or _
                   cFeature.m_dDiamInc <> cFeatureToVerify.m_dDiamInc Or _
                   cFeature.m_dDist <> cFeatureToVerify.m_dDist Or _
                   cFeature.m_dEndAngle <> cFeatureToVerify.m_dEndAngle Or _
                   cFeature.m_dLenInc <> cFeatureToVerify.m_dLenInc Or _
                   cFeature.m_iHoleType <> cFeatureToVerify.m_iHoleType Or _
                   cFeature.m_iNumCols <> cFeatureToVerify.m_iNumCols Or _
                   cFeature.m_iNumHoles <> cFeatureToVerify.m_iNumHoles Or _
                   cFeature.m_iNumRows <> cFeatureToVerify.m_iNumRows Or _
                   cFeature.m_iType <> cFeatureToVerify.m_iType Then
                        iIDDifference = 103
                    ElseIf cFeature.m_strCustomProfile <> cFeatureToVerify.m_strCustomProfile Or _
                        cFeature.m_strPathProfile <> cFeatureToVerify.m_strPathProfile Then
                        iIDDifference = 104
                    Else
                        iFinalCnt = iFinalCnt + 1
                        Exit For
                    End If
                Next
            Next

            ' Example: with three features where the second finds no counterpart, iFinalCnt ends
            ' at 2 and the elements differ with code 101.
            If iFinalCnt <> cElDef.m_cFeatures.Count Then
                iIDDifference = 101
                'This condition permit check internal position to prespective of feature identity
                isEqual = False
            Else
                ' Cut-in lists are compared only when both exist. They must have the same length,
                ' and every string of the first must occur somewhere in the second; two empty
                ' arrays pass.
                If Not cElDef.m_strPartProfileIncisioni Is Nothing And Not cElDefToVerify.m_strPartProfileIncisioni Is Nothing Then
                    If cElDef.m_strPartProfileIncisioni.Length <> cElDefToVerify.m_strPartProfileIncisioni.Length Then
                        iIDDifference = 110
                        isEqual = False
                        GoTo EndMethod
                    End If

                    iFinalCnt = 0
                    For i As Integer = 0 To cElDef.m_strPartProfileIncisioni.Length - 1
                        For j As Integer = 0 To cElDefToVerify.m_strPartProfileIncisioni.Length - 1
                            If cElDef.m_strPartProfileIncisioni(i) <> cElDefToVerify.m_strPartProfileIncisioni(j) Then
                                iIDDifference = 111
                            Else
                                iFinalCnt = iFinalCnt + 1
                                Exit For
                            End If
                        Next
                    Next
                    If iFinalCnt <> cElDef.m_strPartProfileIncisioni.Length Then
                        iIDDifference = 110
                        isEqual = False
                        GoTo EndMethod
                    End If

                ElseIf Not cElDef.m_strPartProfileIncisioni Is Nothing Xor Not cElDefToVerify.m_strPartProfileIncisioni Is Nothing Then
                    ' Exactly one side has a cut-in list, which counts as a difference; when both
                    ' are Nothing this step passes.
                    iIDDifference = 110
                    isEqual = False
                    GoTo EndMethod
                End If

                ' The face comparison runs only after every other check has matched; True from it
                ' means the bodies differ.
                If VerifyDifferencesBetweenFaces(cElDef, cElDefToVerify) Then
                    isEqual = False
                Else
                    isEqual = True
                End If
            End If
        End If

EndMethod:
        Return isEqual
    End Function

    ''' <summary>
    ''' Returns True when the elements' bodies differ, whatever the variable name says. When both
    ''' elements are parts, a different face count gives True. So does any plane face whose
    ''' counterpart at the same index in the other id list is not a plane with the same scaled
    ''' midpoint and normal. Non-plane faces are ignored. When either element is not a part, the
    ''' result is True only if the two element types differ.
    ''' </summary>
    Private Function VerifyDifferencesBetweenFaces(ByVal cElDef As ElementDefinition, ByVal cElDefToVerify As ElementDefinition) As Boolean
        Dim bIsEqual As Boolean = False

        Dim cElemToFix As IZElement = cElDef.m_cIZElement
        Dim cElemToCheck As IZElement = cElDefToVerify.m_cIZElement

        If cElemToFix.Type = eZElementType.Z_ELEMENT_PART And cElemToCheck.Type = eZElementType.Z_ELEMENT_PART Then

            Dim cZPartToFix As IZPart = CType(cElemToFix, IZPart)
            Dim cZPartToCheck As IZPart = CType(cElemToCheck, IZPart)
            Dim cZBodyToFix As IZBody = cZPartToFix.GetBody(True)
            Dim cZBodyToCheck As IZBody = cZPartToCheck.GetBody(True)
            If cZBodyToFix.GetFacesCount <> cZBodyToCheck.GetFacesCount Then
                bIsEqual = True
            Else

                Dim objFaceIdsToFix As Object = cZBodyToFix.GetFaceIds
                Dim objFaceIdsToCheck As Object = cZBodyToCheck.GetFaceIds
                ' The body object is cast to IZBodyFace to query face types and midpoints by face
                ' id.
                Dim cZSurfToFix As IZBodyFace = CType(cZBodyToFix, IZBodyFace)
                Dim cZSurfToCheck As IZBodyFace = CType(cZBodyToCheck, IZBodyFace)

                Dim iTotFacesChecked As Integer = 0
                Dim iTotPlaneFace As Integer = 0

                ' Faces are paired by position in the two id lists, so two equal bodies whose
                ' faces are listed in a different order are reported as different.
                For i As Integer = 0 To objFaceIdsToFix.length - 1

                    ' Ids not greater than zero are skipped and count neither as plane faces nor
                    ' as checked faces.
                    If objFaceIdsToFix(i) > 0 Then

                        Dim eFaceTypeToFix As eZSurfaceType = cZSurfToFix.GetFaceType(objFaceIdsToFix(i))
                        Select Case eFaceTypeToFix

                            Case eZSurfaceType.Z_SURFACE_PLANE

                                ' Counted before the partner is examined, so a plane face whose
                                ' partner is not a plane leaves the two totals unequal.
                                iTotPlaneFace += 1

                                Dim j As Integer = i
                                Dim eFaceTypeToCheck As eZSurfaceType = cZSurfToCheck.GetFaceType(objFaceIdsToCheck(j))
                                Select Case eFaceTypeToCheck
                                    Case eZSurfaceType.Z_SURFACE_PLANE

                                        Dim cMidPtFaceToFix As ZMathPoint = Nothing
                                        Dim cMidNormVectFaceToFix As ZMathVector = Nothing
                                        cZSurfToFix.GetFaceMidInfo(objFaceIdsToFix(i), cMidPtFaceToFix, cMidNormVectFaceToFix)

                                        'DEBUG PRINT - Plane Origin - Mid Face
                                        System.Diagnostics.Debug.Print("Plane Origin  " & cMidPtFaceToFix.X * 1000 & "  " & cMidPtFaceToFix.Y * 1000 & "  " & cMidPtFaceToFix.Z * 1000)
                                        'DEBUG PRINT - Plane Normal - Mid Face
                                        System.Diagnostics.Debug.Print("Plane Normal  " & cMidNormVectFaceToFix.X & "   " & cMidNormVectFaceToFix.Y & "   " & cMidNormVectFaceToFix.Z)

                                        Dim cMidPtFaceToCheck As ZMathPoint = Nothing
                                        Dim cMidNormVectFaceToCheck As ZMathVector = Nothing
                                        cZSurfToCheck.GetFaceMidInfo(objFaceIdsToCheck(j), cMidPtFaceToCheck, cMidNormVectFaceToCheck)

                                        'DEBUG PRINT - Plane Origin - Mid Face
                                        System.Diagnostics.Debug.Print("Plane Origin  " & cMidPtFaceToCheck.X * 1000 & "  " & cMidPtFaceToCheck.Y * 1000 & "  " & cMidPtFaceToCheck.Z * 1000)
                                        'DEBUG PRINT - Plane Normal - Mid Face
                                        System.Diagnostics.Debug.Print("Plane Normal  " & cMidNormVectFaceToCheck.X & "   " & cMidNormVectFaceToCheck.Y & "   " & cMidNormVectFaceToCheck.Z)

                                        'DEBUG PRINT Separator
                                        System.Diagnostics.Debug.Print("")
                                        '*********************


                                        Dim bIsANotSamePlane As Boolean = False
                                        ' The checks below scale midpoint and normal components by
                                        ' 1000 and round to three decimals, so values agree when
                                        ' they match to a millionth of the stored unit. For
                                        ' example, 0.1234561 and 0.1234564 both become 123.456.
                                        If eFaceTypeToFix <> eFaceTypeToCheck Then
                                            bIsANotSamePlane = True
                                        End If
                                        'Now I must verify if it Origin Points are very closed and if the angle between Normal are less than 1°.  
                                        If Math.Round(cMidPtFaceToFix.X * 1000, 3) <> Math.Round(cMidPtFaceToCheck.X * 1000, 3) Or Math.Round(cMidPtFaceToFix.Y * 1000, 3) <> Math.Round(cMidPtFaceToCheck.Y * 1000, 3) _
                                            Or Math.Round(cMidPtFaceToFix.Z * 1000, 3) <> Math.Round(cMidPtFaceToCheck.Z * 1000, 3) Then
                                            bIsANotSamePlane = True
                                        End If
                                        If Math.Round(cMidNormVectFaceToFix.X * 1000, 3) <> Math.Round(cMidNormVectFaceToCheck.X * 1000, 3) Or _
                                            Math.Round(cMidNormVectFaceToFix.Y * 1000, 3) <> Math.Round(cMidNormVectFaceToCheck.Y * 1000, 3) Or _
                                            Math.Round(cMidNormVectFaceToFix.Z * 1000, 3) <> Math.Round(cMidNormVectFaceToCheck.Z * 1000, 3) Then
                                            bIsANotSamePlane = True
                                        End If

                                        ' Each matching plane face is counted, and the scan goes
                                        ' on over all faces of cZBodyToFix, so iTotPlaneFace
                                        ' counts every plane face.
                                        If Not bIsANotSamePlane Then
                                            iTotFacesChecked += 1
                                        End If

                                End Select

                        End Select
                    End If
                Next
                ' Any plane face without a matching partner makes the bodies differ.
                If iTotFacesChecked <> iTotPlaneFace Then
                    bIsEqual = True
                Else
                End If
            End If

        Else
            ' Elements that are not both parts are not compared by geometry; only a type mismatch
            ' counts.
            If cElemToFix.Type <> cElemToCheck.Type Then
                bIsEqual = True
            Else
            End If
        End If


        Return bIsEqual
    End Function

    ''' <summary>
    ''' Compares two standard panels in this order: size (-10), materials (-11), chamfers (-12),
    ''' curved flag (-13), curvature data (-14), the two covers (-15 to -18), border count and
    ''' borders (-19, -20), then reference border and reference cover (-21, -22). Height and length
    ''' are rounded to three decimals; thickness and every other value are compared exactly. Returns
    ''' True only when all checks pass.
    ''' </summary>
    Private Function IsPanelStdEqual(ByVal cPanel As GARDENIAPannello.Pannello, ByVal cPanelToVerify As GARDENIAPannello.Pannello, ByRef iIDDifference As Integer) As Boolean
        Dim bEqual As Boolean = False

        If Math.Round(cPanel.H, 3) <> Math.Round(cPanelToVerify.H, 3) Or _
           Math.Round(cPanel.L, 3) <> Math.Round(cPanelToVerify.L, 3) Or _
           cPanel.S <> cPanelToVerify.S Then
            iIDDifference = -10
            bEqual = False
            GoTo EndMethod
        End If
        If cPanel.Materiale <> cPanelToVerify.Materiale Or _
         cPanel.MaterialType <> cPanelToVerify.MaterialType Then
            iIDDifference = -11
            bEqual = False
            GoTo EndMethod
        End If
        If cPanel.BottomChamfer <> cPanelToVerify.BottomChamfer Or _
        cPanel.TopChamfer <> cPanelToVerify.TopChamfer Or _
        cPanel.LeftChamfer <> cPanelToVerify.LeftChamfer Or _
        cPanel.RightChamfer <> cPanelToVerify.RightChamfer Then
            iIDDifference = -12
            bEqual = False
            GoTo EndMethod
        End If
        If cPanel.IsCurvedPanel <> cPanelToVerify.IsCurvedPanel Then
            iIDDifference = -13
            bEqual = False
            GoTo EndMethod
        End If
        'Devo verificare solo per i pannelli curvi.
        If cPanel.IsCurvedPanel And cPanelToVerify.IsCurvedPanel Then
            If cPanel.AngleLat <> cPanelToVerify.AngleLat Or _
            cPanel.Radius <> cPanelToVerify.Radius Or _
            cPanel.CordHeight <> cPanelToVerify.CordHeight Or _
            cPanel.ArcDirection <> cPanelToVerify.ArcDirection Or _
            cPanel.ArcLenght <> cPanelToVerify.ArcLenght Then
                iIDDifference = -14
                bEqual = False
                GoTo EndMethod
            End If
        End If

        ' Cover slots 0 and 1 are read on both panels; their details are compared only when both
        ' sides have that cover active.
        If cPanel.Cover(0).IsActive <> cPanelToVerify.Cover(0).IsActive Then
            iIDDifference = -15
            bEqual = False
            GoTo EndMethod
        ElseIf cPanel.Cover(0).IsActive And cPanelToVerify.Cover(0).IsActive Then
            If cPanel.Cover(0).IsInAddiction <> cPanelToVerify.Cover(0).IsInAddiction Or _
            cPanel.Cover(0).PositionNote <> cPanelToVerify.Cover(0).PositionNote Or _
            cPanel.Cover(0).Materiale <> cPanelToVerify.Cover(0).Materiale Or _
            cPanel.Cover(0).MaterialType <> cPanelToVerify.Cover(0).MaterialType Or _
            cPanel.Cover(0).Thickness <> cPanelToVerify.Cover(0).Thickness Then
                iIDDifference = -16
                bEqual = False
                GoTo EndMethod
            End If
        End If
        If cPanel.Cover(1).IsActive <> cPanelToVerify.Cover(1).IsActive Then
            iIDDifference = -17
            bEqual = False
            GoTo EndMethod
        ElseIf cPanel.Cover(1).IsActive And cPanelToVerify.Cover(1).IsActive Then
            If cPanel.Cover(1).IsInAddiction <> cPanelToVerify.Cover(1).IsInAddiction Or _
             cPanel.Cover(1).PositionNote <> cPanelToVerify.Cover(1).PositionNote Or _
             cPanel.Cover(1).Materiale <> cPanelToVerify.Cover(1).Materiale Or _
             cPanel.Cover(1).MaterialType <> cPanelToVerify.Cover(1).MaterialType Or _
             cPanel.Cover(1).Thickness <> cPanelToVerify.Cover(1).Thickness Then
                iIDDifference = -18
                bEqual = False
                GoTo EndMethod
            End If
        End If

        If cPanel.BordersCount <> cPanelToVerify.BordersCount Then
            iIDDifference = -19
            bEqual = False
            GoTo EndMethod
        Else
            ' The loop stops at Length - 2, so the last slot of Borders is not compared; pairs
            ' where either border is Nothing are skipped.
            For i As Integer = 0 To cPanel.Borders.Length - 2
                Dim cBord As GARDENIAPannello.Border = cPanel.Borders(i)
                Dim cBordToCheck As GARDENIAPannello.Border = cPanelToVerify.Borders(i)
                If Not cBord Is Nothing And Not cBordToCheck Is Nothing Then
                    If cBord.IsActive <> cBordToCheck.IsActive Then
                        iIDDifference = -20
                        bEqual = False
                        GoTo EndMethod
                    ElseIf cBord.IsActive And cBordToCheck.IsActive Then
                        ' Active borders must match in every listed value, and their normals must
                        ' report ICVect_Same from GetColinearStatus.
                        If cBord.IsInAddiction <> cBordToCheck.IsInAddiction Or _
                        cBord.PositionNote <> cBordToCheck.PositionNote Or _
                        cBord.Materiale <> cBordToCheck.Materiale Or _
                        cBord.MaterialType <> cBordToCheck.MaterialType Or _
                        cBord.Order <> cBordToCheck.Order Or _
                        cBord.Thickness <> cBordToCheck.Thickness Or _
                        cBord.VecNormal.GetColinearStatus(cBordToCheck.VecNormal) <> ICVector4d.ICColinearStatus.ICVect_Same Then
                            iIDDifference = -20
                            bEqual = False
                            GoTo EndMethod
                        End If
                    End If
                End If
            Next
            ''Else Devo continuare a verificare.

            If cPanel.RefBorder <> cPanelToVerify.RefBorder Then
                iIDDifference = -21
                bEqual = False
                GoTo EndMethod
            End If

            If cPanel.RefCover <> cPanelToVerify.RefCover Then
                iIDDifference = -22
                bEqual = False
                GoTo EndMethod
            End If

            bEqual = True
        End If

EndMethod:
        'Verifico solo lo schema.
        Return bEqual

    End Function

    ''' <summary>
    ''' Same order and codes as the standard-panel comparer, but with exact size comparison and
    ''' without the chamfer, curvature and reference checks.
    ''' </summary>
    Private Function IsPanelGenEqual(ByVal cPanel As GARDENIAPannello.Generic, ByVal cPanelToVerify As GARDENIAPannello.Generic, ByRef iIDDifference As Integer) As Boolean
        Dim bEqual As Boolean = False
        If cPanel.H <> cPanelToVerify.H Or _
        cPanel.L <> cPanelToVerify.L Or _
        cPanel.S <> cPanelToVerify.S Then
            iIDDifference = -10
            bEqual = False
            GoTo EndMethod
        End If

        If cPanel.Materiale <> cPanelToVerify.Materiale Or _
            cPanel.MaterialType <> cPanelToVerify.MaterialType Then
            iIDDifference = -11
            bEqual = False
            GoTo EndMethod
        End If

        If cPanel.Cover(0).IsActive <> cPanelToVerify.Cover(0).IsActive Then
            iIDDifference = -15
            bEqual = False
            GoTo EndMethod
        ElseIf cPanel.Cover(0).IsActive And cPanelToVerify.Cover(0).IsActive Then
            If cPanel.Cover(0).IsInAddiction <> cPanelToVerify.Cover(0).IsInAddiction Or _
            cPanel.Cover(0).PositionNote <> cPanelToVerify.Cover(0).PositionNote Or _
            cPanel.Cover(0).Materiale <> cPanelToVerify.Cover(0).Materiale Or _
            cPanel.Cover(0).MaterialType <> cPanelToVerify.Cover(0).MaterialType Or _
            cPanel.Cover(0).Thickness <> cPanelToVerify.Cover(0).Thickness Then
                iIDDifference = -16
                bEqual = False
                GoTo EndMethod
            End If
        End If
        If cPanel.Cover(1).IsActive <> cPanelToVerify.Cover(1).IsActive Then
            iIDDifference = -17
            bEqual = False
            GoTo EndMethod
        ElseIf cPanel.Cover(1).IsActive And cPanelToVerify.Cover(1).IsActive Then
            If cPanel.Cover(1).IsInAddiction <> cPanelToVerify.Cover(1).IsInAddiction Or _
             cPanel.Cover(1).PositionNote <> cPanelToVerify.Cover(1).PositionNote Or _
             cPanel.Cover(1).Materiale <> cPanelToVerify.Cover(1).Materiale Or _
             cPanel.Cover(1).MaterialType <> cPanelToVerify.Cover(1).MaterialType Or _
             cPanel.Cover(1).Thickness <> cPanelToVerify.Cover(1).Thickness Then
                iIDDifference = -18
                bEqual = False
                GoTo EndMethod
            End If
        End If

        If cPanel.BordersCount <> cPanelToVerify.BordersCount Then
            iIDDifference = -19
            bEqual = False
            GoTo EndMethod
        Else
            For i As Integer = 0 To cPanel.Borders.Length - 2
                Dim cBord As GARDENIAPannello.Border = cPanel.Borders(i)
                Dim cBordToCheck As GARDENIAPannello.Border = cPanelToVerify.Borders(i)
                If Not cBord Is Nothing And Not cBordToCheck Is Nothing Then
                    If cBord.IsActive <> cBordToCheck.IsActive Then
                        iIDDifference = -20
                        bEqual = False
                        GoTo EndMethod
                    ElseIf cBord.IsActive And cBordToCheck.IsActive Then
                        If cBord.IsInAddiction <> cBordToCheck.IsInAddiction Or _
                        cBord.PositionNote <> cBordToCheck.PositionNote Or _
                        cBord.Materiale <> cBordToCheck.Materiale Or _
                        cBord.MaterialType <> cBordToCheck.MaterialType Or _
                        cBord.Order <> cBordToCheck.Order Or _
                        cBord.Thickness <> cBordToCheck.Thickness Or _
                        cBord.VecNormal.GetColinearStatus(cBordToCheck.VecNormal) <> ICVector4d.ICColinearStatus.ICVect_Same Then
                            iIDDifference = -20
                            bEqual = False
                            GoTo EndMethod
                        End If
                    End If
                End If
            Next
            bEqual = True
            ''Else Devo continuare a verificare.
        End If

EndMethod:
        'Verifico solo lo schema.
        Return bEqual
    End Function

    ''' <summary>
    ''' Curved panels match on exact height, length and thickness only; a mismatch is reported as
    ''' code 30.
    ''' </summary>
    Private Function IsPanelCrvEqual(ByVal cPanel As GARDENIAPannello.Curved, ByVal cPanelToVerify As GARDENIAPannello.Curved, ByRef iIDDifference As Integer) As Boolean

        Dim bEqual As Boolean = False

        If cPanel.H <> cPanelToVerify.H Or _
        cPanel.L <> cPanelToVerify.L Or _
        cPanel.S <> cPanelToVerify.S Then
            iIDDifference = 30
            bEqual = False
        Else

            bEqual = True
        End If


        Return bEqual

    End Function

    ''' <summary>
    ''' Returns the value of the first custom property named "GARDENIA_ID", or "" when there is none.
    ''' </summary>
    Private Function GetGARDENIA_ID(ByVal cIZelm As IZElement) As String
        Dim strGARDENIA_ID As String = ""
        ' Proceed to get all the custom properties
        Dim cIZCpm As IZCustomPropMgr = cIZelm.CustomPropMgr(True)
        For UserProps As Integer = 0 To cIZCpm.Count - 1
            Dim strName As String = ""
            Dim objAnyValue As Object = Nothing
            cIZCpm.GetAt(UserProps, strName, objAnyValue)

            If strName = "GARDENIA_ID" Then
                strGARDENIA_ID = CType(objAnyValue, String)
                Exit For
            End If
        Next

        Return strGARDENIA_ID
    End Function

    '28/08/2018
    Private Function getMirrorData(ByVal cIZElement As IZElement) As String
        ' Joins the mirror flag of the element's shape and then of each ancestor up to the root.
        ' For example, an element flagged "1" under two unflagged assemblies gives "100". Reads
        ' before the Try are unguarded and fail up to the constructor; a failure while walking
        ' parents only ends the walk.
        Dim objShape As Object = Utils.XformIZElementToTShape(m_objICpage, cIZElement)
        Dim objTPOS As Object = objShape.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        Dim strMirr As String = objTPOS.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value
        Try
            Dim objPar As Object = objShape.parent
            ' Label-based loop that climbs one parent per pass until the parent is Nothing.
            Loop1:
            If objPar IsNot Nothing Then
                objTPOS = objPar.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
                strMirr = strMirr & objTPOS.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value
                objPar = objPar.parent
                GoTo Loop1
            End If
        Catch ex As Exception

        End Try
        Return strMirr
    End Function
    '14/02/2020
    Private Function GetShapePathName(ByVal cIZelm As IZElement) As String
        ' Prefixes parent names until GetParent returns Nothing or throws. For example, a part
        ' "Door" under "Cab" under "Root" gives "Root/Cab/Door".
        Dim strReturn As String = ""
        Dim strPathname As String = ""
        ' Perform an exception leave.
        strPathname = cIZelm.Name
        Dim cPart As IZElement = CType(cIZelm, IZElement)
        Do
            Try
                cPart = cPart.GetParent

                If cPart IsNot Nothing Then
                    strPathname = cPart.Name & "/" & strPathname
                End If
            Catch ex As Exception
                Exit Do
            End Try

        Loop While cPart IsNot Nothing
        strReturn = strPathname
        Return strReturn
    End Function
    '07/09/2020
    Private Function GetIncisioni(ByVal cIZElement As IZElement) As String()
        'E.g. TAVOLERIA >>> Losanga.9001
        Dim objReturn As String() = Nothing
        ' Counts, then encodes, the sibling elements that are profile parts and whose names start
        ' with this element's name. Because this is a prefix match, a sibling named "Side10" also
        ' counts for "Side1". Both passes apply the same filter, so the array is filled exactly.
        Dim cIZElmParent As IZElement = cIZElement.GetParent

        Dim cZArray As IZArray = cIZElmParent.GetChildrenZArray
        Dim iTotElements As Integer = 0
        Dim iProfileCut As Integer = 0

        cZArray.Count(iTotElements)

        For i As Integer = 0 To iTotElements - 1
            Dim cIZelmChild As IZElement = Nothing
            'Visual Basic can't resolve overload on IZArray.Get method. It needs a specific cast
            cZArray.Get(i, cIZelmChild)
            If cIZelmChild.Name.StartsWith(cIZElement.Name) And cIZelmChild.Type = eZElementType.Z_ELEMENT_PROFILE_PART Then
                iProfileCut += 1
            End If
        Next
        ' With no matches this ReDim gives a zero-length array, not Nothing.
        ReDim Preserve objReturn(iProfileCut - 1)
        If iProfileCut > 0 Then
            Dim iCnt As Integer = 0
            For i As Integer = 0 To iTotElements - 1
                Dim cIZelmChild As IZElement = Nothing
                'Visual Basic can't resolve overload on IZArray.Get method. It needs a specific cast
                cZArray.Get(i, cIZelmChild)

                If cIZelmChild.Name.StartsWith(cIZElement.Name) And cIZelmChild.Type = eZElementType.Z_ELEMENT_PROFILE_PART Then
                    Dim objTShape As Object = Utils.XformIZElementToTShape(m_objICpage, cIZelmChild)
                    Dim objTrueShape As Object = objTShape.instanceshape
                    ' The profile part's instance shape is encoded directly as a profile through
                    ' setProfileString.
                    objReturn(iCnt) = setProfileString(objTrueShape)
                    iCnt += 1
                End If
            Next
        End If

        Return objReturn
    End Function

    ''' <summary>
    ''' Walks up from the element's parent until a shape passes IsMainAssemblyCabinet; the element's
    ''' own shape is never tested. If the walk passes the root without a match, the member access on
    ''' Nothing throws and the method returns Nothing.
    ''' </summary>
    Private Function GetCabinetTShape(ByVal objTShape As Object) As Object
        Dim objReturn As Object = Nothing

        Try
            Dim objParent As Object = objTShape.parent
            Try
                Do
                    If Utils.IsMainAssemblyCabinet(objParent.instanceshape) Then
                        objReturn = objParent
                        Exit Do
                    Else
                        objParent = objParent.parent
                    End If
                Loop
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Return objReturn
    End Function
#End Region

End Class
