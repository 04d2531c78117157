' Stand-in for the maker's panel library (namespace GARDENIAPannello, also named OKEPannello and
' pannelloNs by the callers). A panel is a part of the host scene marked as a panel; its data lives
' in attribute sets of the part's element:
'   <panel set>   ("OKEPanello" for panels, "OKEPanelloGeneric" for generic, "OKEPanelloCurved" for
'                 curved panels): Material, MaterialType, MaterialCategory, GrainDirection,
'                 OverDimValueL/H/S, OverDimOptionL/H/S, IDBorderRef, IDCoverRef, ApplyTexture,
'                 UnitPrice, Discard, UnitOfMeasure, Texture, Transparency, Density,
'                 CodeExpression, DescrExpression, chamfers and the curved panel's arc values;
'   "Cover_0", "Cover_1" (front/top, back/bottom face) and "Border_0" … "Border_3" (bottom, right,
'                 top, left edge): the cover and border data.
' The panel's length, height and thickness (L, H, S) are those of its shape, in millimetres (as the
' host's automation objects give them); the covers and borders lie on its faces and edges, in the
' panel's own frame (X along L, Y along H, Z along S), in millimetres too.
Imports System.Globalization
Imports interop.ValvaVik

Public MustInherit Class PanelBase

    Protected m_objShape As Object
    Protected m_cIZElement As IZElement
    Protected m_cCovers(1) As Cover
    Protected m_cBorders(4) As Border
    Protected m_iHighlightedBorder As Integer = -1

    Protected Sub New()
        InitCoversAndBorders()
    End Sub

    Protected Sub New(ByVal objShape As Object)
        Me.New(objShape, Nothing)
    End Sub

    ''' <summary>From the panel's shape and element, given in either order.</summary>
    Protected Sub New(ByVal objFirst As Object, ByVal objSecond As Object)
        If IsElement(objFirst) Then
            m_cIZElement = objFirst
            m_objShape = objSecond
        Else
            m_objShape = objFirst
            m_cIZElement = objSecond
        End If
        If m_cIZElement Is Nothing AndAlso m_objShape IsNot Nothing Then m_cIZElement = Utils.XformShapeToIZElement(m_objShape)
        InitCoversAndBorders()
        LoadPanelInformations()
        GetCoverBordersInfo()
    End Sub

    ''' <summary>Name of the attribute set holding this kind of panel's data.</summary>
    Protected MustOverride ReadOnly Property SetName As String

    ''' <summary>The marker (name 1 of the shape's variable component) of this kind of panel.</summary>
    Protected MustOverride ReadOnly Property KindMarker As String

    Private Sub InitCoversAndBorders()
        For i As Integer = 0 To 1
            m_cCovers(i) = New Cover(Me, i)
        Next
        For i As Integer = 0 To 3
            m_cBorders(i) = New Border(Me, i)
        Next
    End Sub

    Private Shared Function IsElement(ByVal obj As Object) As Boolean
        Return TypeOf obj Is IZElement
    End Function

#Region "Data"

    Public Property Materiale As String = ""
    Public Property MaterialType As String = ""
    Public Property MaterialCategory As String = ""
    Public Property GrainDirection As Integer
    Public Property OverdimOptionL As Integer
    Public Property OverdimOptionH As Integer
    Public Property OverdimOptionS As Integer
    Public Property OverdimValueL As String = "0"
    Public Property OverdimValueH As String = "0"
    Public Property OverdimValueS As String = "0"
    Private m_bApplyTexture As Boolean

    ''' <summary>Whether the part shows the panel's texture: setting it puts the texture on the part in the scene, or takes it off with the covers' and borders' textures.</summary>
    Public Property ApplyTexture As Boolean
        Get
            Return m_bApplyTexture
        End Get
        Set(ByVal value As Boolean)
            m_bApplyTexture = value
            If m_objShape Is Nothing Then Return
            PartFinish().Texture = If(value, Texture, "")
            If Not value Then PartFinish().FaceTextures.Clear()
        End Set
    End Property

    Public Property UnitPrice As Double
    Public Property Discard As Double
    Public Property UnitOfMeasure As Integer
    Public Property Texture As String = ""
    Public Property Transparency As Integer
    Public Property Density As Double
    Public Property CodeExpression As String = ""
    Public Property DescrExpression As String = ""
    Public Property TopChamfer As Double
    Public Property BottomChamfer As Double
    Public Property LeftChamfer As Double
    Public Property RightChamfer As Double
    Public Property AngleLat As Double
    Public Property Radius As Double
    Public Property CordHeight As Double
    Public Property ArcDirection As Integer
    Public Property ArcLenght As Double

    ''' <summary>1-based index of the reference border, 0 = none.</summary>
    Public Property RefBorder As Integer

    ''' <summary>1-based index of the reference cover, 0 = none.</summary>
    Public Property RefCover As Integer

    Public ReadOnly Property IsCurvedPanel As Boolean
        Get
            Return Radius <> 0
        End Get
    End Property

    ''' <summary>The panel's element (as Object: callers use it late-bound, e.g. the result of its SetDirtyFlag).</summary>
    Public ReadOnly Property PanelIZElement As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    ''' <summary>The panel's shape.</summary>
    Public ReadOnly Property PartPanel As Object
        Get
            Return m_objShape
        End Get
    End Property

    Public ReadOnly Property L As Double
        Get
            If m_objShape Is Nothing Then Return 0
            Return Utils.GetPanelValue_L(m_objShape)
        End Get
    End Property

    Public ReadOnly Property H As Double
        Get
            If m_objShape Is Nothing Then Return 0
            Return Utils.GetPanelValue_H(m_objShape)
        End Get
    End Property

    Public ReadOnly Property S As Double
        Get
            If m_objShape Is Nothing Then Return 0
            Return Utils.GetPanelValue_S(m_objShape)
        End Get
    End Property

    Public ReadOnly Property Cover(ByVal iIndex As Integer) As Cover
        Get
            Return m_cCovers(iIndex)
        End Get
    End Property

    ''' <summary>The borders, one per edge (bottom, right, top, left), plus a last empty slot.</summary>
    Public ReadOnly Property Borders As Border()
        Get
            Return m_cBorders
        End Get
    End Property

    Public ReadOnly Property BordersCount As Integer
        Get
            Return m_cBorders.Length - 1
        End Get
    End Property

    Public ReadOnly Property Border1L As Double
        Get
            Return m_cBorders(0).Length
        End Get
    End Property

    Public ReadOnly Property Border2L As Double
        Get
            Return m_cBorders(1).Length
        End Get
    End Property

    Public ReadOnly Property Border3L As Double
        Get
            Return m_cBorders(2).Length
        End Get
    End Property

    Public ReadOnly Property Border4L As Double
        Get
            Return m_cBorders(3).Length
        End Get
    End Property

#End Region

#Region "Reading and storing"

    Private Sub LoadPanelInformations()
        Dim cStore As AttributeStore = AttributeStore.Open(m_cIZElement, SetName)
        If cStore Is Nothing Then Return
        Materiale = cStore.GetText("Material", "")
        MaterialType = cStore.GetText("MaterialType", "")
        MaterialCategory = cStore.GetText("MaterialCategory", "")
        GrainDirection = cStore.GetInteger("GrainDirection", 0)
        OverdimValueL = cStore.GetText("OverDimValueL", "0")
        OverdimValueH = cStore.GetText("OverDimValueH", "0")
        OverdimValueS = cStore.GetText("OverDimValueS", "0")
        OverdimOptionL = cStore.GetInteger("OverDimOptionL", 0)
        OverdimOptionH = cStore.GetInteger("OverDimOptionH", 0)
        OverdimOptionS = cStore.GetInteger("OverDimOptionS", 0)
        RefBorder = cStore.GetInteger("IDBorderRef", 0)
        RefCover = cStore.GetInteger("IDCoverRef", 0)
        m_bApplyTexture = cStore.GetBoolean("ApplyTexture", False)
        UnitPrice = cStore.GetDouble("UnitPrice", 0)
        Discard = cStore.GetDouble("Discard", 0)
        UnitOfMeasure = cStore.GetInteger("UnitOfMeasure", 0)
        Texture = cStore.GetText("Texture", "")
        Transparency = cStore.GetInteger("Transparency", 0)
        Density = cStore.GetDouble("Density", 0)
        CodeExpression = cStore.GetText("CodeExpression", "")
        DescrExpression = cStore.GetText("DescrExpression", "")
        TopChamfer = cStore.GetDouble("TopChamfer", 0)
        BottomChamfer = cStore.GetDouble("BottomChamfer", 0)
        LeftChamfer = cStore.GetDouble("LeftChamfer", 0)
        RightChamfer = cStore.GetDouble("RightChamfer", 0)
        AngleLat = cStore.GetDouble("AngleLat", 0)
        Radius = cStore.GetDouble("Radius", 0)
        CordHeight = cStore.GetDouble("CordHeight", 0)
        ArcDirection = cStore.GetInteger("ArcDirection", 0)
        ArcLenght = cStore.GetDouble("ArcLenght", 0)
    End Sub

    ''' <summary>Writes the panel's own data (not its covers and borders) to its attribute set.</summary>
    Public Sub StorePanelInformations()
        Dim cStore As AttributeStore = AttributeStore.OpenOrCreate(m_cIZElement, SetName)
        cStore.SetValue("Material", Materiale)
        cStore.SetValue("MaterialType", MaterialType)
        cStore.SetValue("MaterialCategory", MaterialCategory)
        cStore.SetValue("GrainDirection", GrainDirection)
        cStore.SetValue("OverDimValueL", OverdimValueL)
        cStore.SetValue("OverDimValueH", OverdimValueH)
        cStore.SetValue("OverDimValueS", OverdimValueS)
        cStore.SetValue("OverDimOptionL", OverdimOptionL)
        cStore.SetValue("OverDimOptionH", OverdimOptionH)
        cStore.SetValue("OverDimOptionS", OverdimOptionS)
        cStore.SetValue("IDBorderRef", RefBorder)
        cStore.SetValue("IDCoverRef", RefCover)
        cStore.SetValue("ApplyTexture", ApplyTexture)
        cStore.SetValue("UnitPrice", UnitPrice)
        cStore.SetValue("Discard", Discard)
        cStore.SetValue("UnitOfMeasure", UnitOfMeasure)
        cStore.SetValue("Texture", Texture)
        cStore.SetValue("Transparency", Transparency)
        cStore.SetValue("Density", Density)
        cStore.SetValue("CodeExpression", CodeExpression)
        cStore.SetValue("DescrExpression", DescrExpression)
        cStore.SetValue("TopChamfer", TopChamfer)
        cStore.SetValue("BottomChamfer", BottomChamfer)
        cStore.SetValue("LeftChamfer", LeftChamfer)
        cStore.SetValue("RightChamfer", RightChamfer)
        cStore.SetValue("AngleLat", AngleLat)
        cStore.SetValue("Radius", Radius)
        cStore.SetValue("CordHeight", CordHeight)
        cStore.SetValue("ArcDirection", ArcDirection)
        cStore.SetValue("ArcLenght", ArcLenght)
    End Sub

    ''' <summary>Reads the covers and borders from the element.</summary>
    Public Sub GetCoverBordersInfo()
        For Each cCover As Cover In m_cCovers
            cCover.Load(m_cIZElement)
        Next
        For i As Integer = 0 To 3
            m_cBorders(i).Load(m_cIZElement)
        Next
    End Sub

    ''' <summary>Reads the covers and borders; bHighlight also shows the reference border.</summary>
    Public Sub GetPanelCoverBorderInfo(ByVal bHighlight As Boolean)
        GetCoverBordersInfo()
        If bHighlight AndAlso RefBorder > 0 Then HilightSelectedBorder(RefBorder - 1)
    End Sub

    ''' <summary>Reads the covers and borders for a bill of materials; True when any of them is active.</summary>
    Public Function GetCoverBordersForBOM() As Boolean
        GetCoverBordersInfo()
        For Each cCover As Cover In m_cCovers
            If cCover.IsActive Then Return True
        Next
        For i As Integer = 0 To 3
            If m_cBorders(i).IsActive Then Return True
        Next
        Return False
    End Function

    Friend Sub StoreCover(ByVal cCover As Cover)
        cCover.Store(m_cIZElement)
    End Sub

    Friend Sub StoreBorder(ByVal cBorder As Border)
        cBorder.Store(m_cIZElement)
    End Sub

    ''' <summary>Releases the panel; with bStore its data is written back first.</summary>
    Public Sub TerminateClass(Optional ByVal bStore As Boolean = False)
        If bStore AndAlso m_cIZElement IsNot Nothing Then
            StorePanelInformations()
            For Each cCover As Cover In m_cCovers
                StoreCover(cCover)
            Next
            For i As Integer = 0 To 3
                StoreBorder(m_cBorders(i))
            Next
        End If
        m_objShape = Nothing
        m_cIZElement = Nothing
    End Sub

#End Region

#Region "Materials"

    ''' <summary>
    ''' Gives the panel the material (category, code, name) and the price, unit, discard and grain
    ''' direction its data file Panels\Materials\&lt;category&gt;\&lt;name&gt;.dat holds, if there is one.
    ''' </summary>
    Public Sub GetMaterialInformations(ByVal strCategory As String, ByVal strCode As String, ByVal strMaterial As String)
        MaterialCategory = strCategory
        MaterialType = strCode
        Materiale = strMaterial
        Dim cData As MaterialData = MaterialData.Read("Materials", strCategory, strMaterial)
        If cData Is Nothing Then Return
        UnitPrice = cData.PriceForThickness(S)
        UnitOfMeasure = cData.IntValue("UM", UnitOfMeasure)
        Discard = cData.DoubleValue("Discard", Discard)
        GrainDirection = cData.IntValue("GrainDirection", GrainDirection)
    End Sub

    ''' <summary>The same for a border, from Panels\Borders\&lt;category&gt;\&lt;name&gt;.dat.</summary>
    Public Sub GetBorderMaterialInformations(ByVal strCategory As String, ByVal strCode As String, ByVal strMaterial As String, ByVal cBorder As Border)
        cBorder.MaterialCategory = strCategory
        cBorder.MaterialType = strCode
        cBorder.Materiale = strMaterial
        Dim cData As MaterialData = MaterialData.Read("Borders", strCategory, strMaterial)
        If cData Is Nothing Then Return
        cBorder.UnitPrice = cData.PriceForThickness(S)
        cBorder.UnitOfMeasure = cData.IntValue("UM", cBorder.UnitOfMeasure)
        cBorder.Discard = cData.DoubleValue("Discard", cBorder.Discard)
    End Sub

#End Region

#Region "Measures and prices"

    ''' <summary>The net size of the panel: its size less the active borders and covers.</summary>
    Public Function getMisuraSezionataOfPanel(ByRef dL As Double, ByRef dH As Double, ByRef dS As Double) As Boolean
        dL = L : dH = H : dS = S
        If m_cBorders(1).IsActive Then dL -= m_cBorders(1).Thickness
        If m_cBorders(3).IsActive Then dL -= m_cBorders(3).Thickness
        If m_cBorders(0).IsActive Then dH -= m_cBorders(0).Thickness
        If m_cBorders(2).IsActive Then dH -= m_cBorders(2).Thickness
        For Each cCover As Cover In m_cCovers
            If cCover.IsActive Then dS -= cCover.Thickness
        Next
        Return True
    End Function

    ''' <summary>
    ''' The quantity of material in the panel's unit of measure (0 square metres, 1 cubic metres,
    ''' 2 pieces, 3 metres of length); False when the panel has no material.
    ''' </summary>
    Public Function getQuantity(ByRef iUnitOfMeasure As Integer, ByRef dQuantity As Double) As Boolean
        If MaterialType = "" AndAlso Materiale = "" Then Return False
        iUnitOfMeasure = UnitOfMeasure
        dQuantity = Quantity(UnitOfMeasure, L, H, S)
        Return True
    End Function

    ''' <summary>Quantity times unit price, with the discard (a percentage) added.</summary>
    Public Function GetTotalPrice() As Double
        Dim iUM As Integer, dQuantity As Double
        If Not getQuantity(iUM, dQuantity) Then Return 0
        Return dQuantity * UnitPrice * (1 + Discard / 100)
    End Function

    Friend Shared Function Quantity(ByVal iUnitOfMeasure As Integer, ByVal dL As Double, ByVal dH As Double, ByVal dS As Double) As Double
        Select Case iUnitOfMeasure
            Case 1
                Return dL * dH * dS / 1000000000.0
            Case 2
                Return 1
            Case 3
                Return dL / 1000.0
            Case Else
                Return dL * dH / 1000000.0
        End Select
    End Function

#End Region

#Region "Scene"

    ''' <summary>Suppresses or restores the panel's own features (its maker's features).</summary>
    Public Sub SetFeaturesSuppressedState(ByVal bState As Boolean)
        If m_objShape Is Nothing Then Return
        Dim objTShape As Object = Utils.XFormShapeToTreeShape(m_objShape)
        If objTShape IsNot Nothing Then Utils.SetFeaturesSuppressedState(objTShape, bState)
    End Sub

    ''' <summary>
    ''' Shows the panel's texture when ApplyTexture is set (else its plain finish), and the textures
    ''' of the active covers and borders on their faces, and redraws it.
    ''' </summary>
    Public Sub UpdateDisplayCoverBordersTextures(ByVal bRedraw As Boolean)
        If m_objShape Is Nothing Then Return
        PartFinish().Texture = If(ApplyTexture, Texture, "")
        For i As Integer = 0 To 1
            SetFaceTexture(BodyFaceId(2, i = 0), If(m_cCovers(i).IsActive, m_cCovers(i).Texture, ""))
        Next
        For i As Integer = 0 To 3
            SetFaceTexture(BorderFaceId(i), If(m_cBorders(i).IsActive, m_cBorders(i).Texture, ""))
        Next
        m_objShape.MarkGraphicsDirty()
        If bRedraw Then m_objShape.update()
    End Sub

    ''' <summary>Takes the borders' textures off their faces.</summary>
    Public Sub HideBordersTextures()
        If m_objShape Is Nothing Then Return
        For i As Integer = 0 To 3
            SetFaceTexture(BorderFaceId(i), "")
        Next
        m_objShape.MarkGraphicsDirty()
    End Sub

    ' The part's finish in the scene (its first finish component, made when it has none).
    Private Function PartFinish() As Object
        Dim objFinishes As Object = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish)
        If objFinishes.Count = 0 Then Return objFinishes.Add.SurfaceFinish
        Return objFinishes.Item(1).SurfaceFinish
    End Function

    Private Sub SetFaceTexture(ByVal iFace As Integer, ByVal strTexture As String)
        Dim objTextures As Object = PartFinish().FaceTextures
        If strTexture = "" Then objTextures.Remove(iFace) Else objTextures(iFace) = strTexture
    End Sub

    ' The face of border i (0 bottom, 1 right, 2 top, 3 left edge).
    Private Function BorderFaceId(ByVal i As Integer) As Integer
        Return BodyFaceId(1 - i Mod 2, i = 1 OrElse i = 2)
    End Function

    ' The face of the part's box body (1 -Z, 2 +Z, 3 -Y, 4 +Y, 5 -X, 6 +X of the part) on the
    ' bMax side of the panel's length (iAxis 0), height (1) or thickness (2): the thickness lies
    ' along the part's thinnest side, the length along a side as long as L.
    Private Function BodyFaceId(ByVal iAxis As Integer, ByVal bMax As Boolean) As Integer
        Dim dSize(2) As Double
        Utils.GetSizeboxDimension(m_objShape, dSize(0), dSize(1), dSize(2))
        Dim iBodyAxis As Integer = Array.IndexOf(dSize, dSize.Min())
        If iAxis < 2 Then
            Dim iLength As Integer = (iBodyAxis + 2) Mod 3
            If Math.Abs(dSize(iLength) - L) > 0.000001 Then iLength = (iBodyAxis + 1) Mod 3
            iBodyAxis = If(iAxis = 0, iLength, 3 - iBodyAxis - iLength)
        End If
        Return If(iBodyAxis = 2, 1, If(iBodyAxis = 1, 3, 5)) + If(bMax, 1, 0)
    End Function

    ''' <summary>Marks a border (0-based) as the highlighted one.</summary>
    Public Sub HilightSelectedBorder(ByVal iIndex As Integer)
        If iIndex < 0 OrElse iIndex > 3 Then Return
        m_iHighlightedBorder = iIndex
        If m_objShape IsNot Nothing Then m_objShape.MarkGraphicsDirty()
    End Sub

    ''' <summary>Removes the border highlight; bRedraw redraws the panel.</summary>
    Public Sub RemoveHighlightPreview(ByVal bRedraw As Boolean)
        m_iHighlightedBorder = -1
        If m_objShape Is Nothing Then Return
        m_objShape.MarkGraphicsDirty()
        If bRedraw Then m_objShape.update()
    End Sub


    ''' <summary>Marks the shape as this kind of panel (names 0 and 1 of its variable component).</summary>
    Protected Sub MarkShape(ByVal objShape As Object)
        Dim objVariables As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable)
        Dim objVariable As Object
        If objVariables.Count = 0 Then
            objVariable = objVariables.Add
        Else
            objVariable = objVariables.Item(1)
        End If
        objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "JalsarioEng"
        objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = KindMarker
    End Sub

#End Region

#Region "Editor windows"

    ''' <summary>Opens the panel editor (a plain stand-in window) on the panel shape.</summary>
    Public Sub EditPanel(ByVal objShape As Object)
        m_objShape = objShape
        m_cIZElement = Utils.XformShapeToIZElement(objShape)
        LoadPanelInformations()
        GetCoverBordersInfo()
        Using frm As New PanelEditor(Me)
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                TerminateClass(True)
            End If
        End Using
    End Sub

    ''' <summary>Opens the material library window (a plain stand-in listing the materials of the panel library).</summary>
    Public Sub OpenMaterialDefinition(ByVal objPage As Object)
        Using frm As New MaterialLibraryWindow()
            frm.ShowDialog()
        End Using
    End Sub

#End Region

End Class
