' Stand-in for the maker's panel library (see PanelBase.vb): covers (veneers on the two faces of a
' panel) and borders (edge bands on its four edges), each kept in its own attribute set of the
' panel's element ("Cover_0", "Cover_1", "Border_0" … "Border_3").
Imports ICAOCommon

''' <summary>What covers and borders share: material, thickness, price and display data.</summary>
Public MustInherit Class CoveringBase

    Protected ReadOnly m_cPanel As PanelBase
    Protected ReadOnly m_iIndex As Integer

    Friend Sub New(ByVal cPanel As PanelBase, ByVal iIndex As Integer)
        m_cPanel = cPanel
        m_iIndex = iIndex
    End Sub

    Protected MustOverride ReadOnly Property SetName As String

    Public Property IsActive As Boolean
    Public Property Materiale As String = ""
    Public Property MaterialType As String = ""
    Public Property MaterialCategory As String = ""
    Public Property Thickness As Double
    Public Property UnitPrice As Double
    Public Property Discard As Double
    Public Property UnitOfMeasure As Integer
    Public Property Texture As String = ""
    Public Property Transparency As Integer
    Public Property IsInAddiction As Boolean
    Public Property PositionNote As String = ""
    Public Property GrainDirection As Integer
    Public Property OverdimOptionL As Integer
    Public Property OverdimOptionH As Integer
    Public Property OverdimOptionS As Integer
    Public Property OverdimValueL As String = "0"
    Public Property OverdimValueH As String = "0"
    Public Property OverdimValueS As String = "0"

    Friend Overridable Sub Load(ByVal cIZElement As Object)
        Dim cStore As AttributeStore = AttributeStore.Open(cIZElement, SetName)
        If cStore Is Nothing Then Return
        IsActive = cStore.GetBoolean("IsActive", False)
        Materiale = cStore.GetText("Material", "")
        MaterialType = cStore.GetText("MaterialType", "")
        MaterialCategory = cStore.GetText("MaterialCategory", "")
        Thickness = cStore.GetDouble("Thickness", 0)
        UnitPrice = cStore.GetDouble("UnitPrice", 0)
        Discard = cStore.GetDouble("Discard", 0)
        UnitOfMeasure = cStore.GetInteger("UnitOfMeasure", 0)
        Texture = cStore.GetText("Texture", "")
        Transparency = cStore.GetInteger("Transparency", 0)
        IsInAddiction = cStore.GetBoolean("IsInAddiction", False)
        PositionNote = cStore.GetText("PositionNote", "")
        GrainDirection = cStore.GetInteger("GrainDirection", 0)
        OverdimOptionL = cStore.GetInteger("OverDimOptionL", 0)
        OverdimOptionH = cStore.GetInteger("OverDimOptionH", 0)
        OverdimOptionS = cStore.GetInteger("OverDimOptionS", 0)
        OverdimValueL = cStore.GetText("OverDimValueL", "0")
        OverdimValueH = cStore.GetText("OverDimValueH", "0")
        OverdimValueS = cStore.GetText("OverDimValueS", "0")
    End Sub

    Friend Overridable Sub Store(ByVal cIZElement As Object)
        Dim cStore As AttributeStore = AttributeStore.OpenOrCreate(cIZElement, SetName)
        cStore.SetValue("IsActive", IsActive)
        cStore.SetValue("Material", Materiale)
        cStore.SetValue("MaterialType", MaterialType)
        cStore.SetValue("MaterialCategory", MaterialCategory)
        cStore.SetValue("Thickness", Thickness)
        cStore.SetValue("UnitPrice", UnitPrice)
        cStore.SetValue("Discard", Discard)
        cStore.SetValue("UnitOfMeasure", UnitOfMeasure)
        cStore.SetValue("Texture", Texture)
        cStore.SetValue("Transparency", Transparency)
        cStore.SetValue("IsInAddiction", IsInAddiction)
        cStore.SetValue("PositionNote", PositionNote)
        cStore.SetValue("GrainDirection", GrainDirection)
        cStore.SetValue("OverDimOptionL", OverdimOptionL)
        cStore.SetValue("OverDimOptionH", OverdimOptionH)
        cStore.SetValue("OverDimOptionS", OverdimOptionS)
        cStore.SetValue("OverDimValueL", OverdimValueL)
        cStore.SetValue("OverDimValueH", OverdimValueH)
        cStore.SetValue("OverDimValueS", OverdimValueS)
    End Sub

    Protected Shared Function ValueOf(ByVal strText As String) As Double
        Return Val(strText.Replace(",", "."))
    End Function

End Class

''' <summary>A cover: 0 on the front/top face (normal +Z of the panel), 1 on the back/bottom face (-Z).</summary>
Public Class Cover
    Inherits CoveringBase

    Friend Sub New(ByVal cPanel As PanelBase, ByVal iIndex As Integer)
        MyBase.New(cPanel, iIndex)
    End Sub

    Protected Overrides ReadOnly Property SetName As String
        Get
            Return "Cover_" & m_iIndex
        End Get
    End Property

    ''' <summary>The normal of the face the cover lies on, in the panel's frame.</summary>
    Public ReadOnly Property FaceNormal As ICVector4d
        Get
            Return New ICVector4d(0, 0, If(m_iIndex = 0, 1, -1))
        End Get
    End Property

    ''' <summary>The cut size of the cover: the panel's length and height with the cover's overdimensions, and its thickness.</summary>
    Public Function getMisuraSezionataOfCover(ByRef dL As Double, ByRef dH As Double, ByRef dS As Double) As Boolean
        dL = m_cPanel.L + ValueOf(OverdimValueL)
        dH = m_cPanel.H + ValueOf(OverdimValueH)
        dS = Thickness
        Return IsActive
    End Function

End Class

''' <summary>A border: 0 bottom edge (along L), 1 right edge (along H), 2 top edge, 3 left edge.</summary>
Public Class Border
    Inherits CoveringBase

    Friend Sub New(ByVal cPanel As PanelBase, ByVal iIndex As Integer)
        MyBase.New(cPanel, iIndex)
    End Sub

    Protected Overrides ReadOnly Property SetName As String
        Get
            Return "Border_" & m_iIndex
        End Get
    End Property

    ''' <summary>1-based number of the edge.</summary>
    Public ReadOnly Property BorderID As Integer
        Get
            Return m_iIndex + 1
        End Get
    End Property

    ''' <summary>Order in which the borders are applied.</summary>
    Public Property Order As Integer
    ''' <summary>How the border meets the neighbouring border at its start and end.</summary>
    Public Property StartPlaceMode As Integer
    Public Property EndPlaceMode As Integer

    ''' <summary>True when the border has a material and a thickness.</summary>
    Public ReadOnly Property AreSettingsValid As Boolean
        Get
            Return (MaterialType <> "" OrElse Materiale <> "") AndAlso Thickness > 0
        End Get
    End Property

    ''' <summary>A border whose settings are not valid is switched off. Returns whether it is active.</summary>
    Public Function CheckBorder() As Boolean
        If Not AreSettingsValid Then IsActive = False
        Return IsActive
    End Function

    ''' <summary>The length of the edge.</summary>
    Public ReadOnly Property Length As Double
        Get
            If m_iIndex Mod 2 = 0 Then Return m_cPanel.L
            Return m_cPanel.H
        End Get
    End Property

    Public Sub GetStartPoint(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        Corner(m_iIndex, dX, dY)
        dZ = 0
    End Sub

    Public Sub GetEndPoint(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        Corner((m_iIndex + 1) Mod 4, dX, dY)
        dZ = 0
    End Sub

    ' Corners 0..3 of the panel's outline: (0,0), (L,0), (L,H), (0,H).
    Private Sub Corner(ByVal iCorner As Integer, ByRef dX As Double, ByRef dY As Double)
        dX = If(iCorner = 1 OrElse iCorner = 2, m_cPanel.L, 0)
        dY = If(iCorner >= 2, m_cPanel.H, 0)
    End Sub

    ''' <summary>The outward normal of the edge's face, in the panel's frame.</summary>
    Public ReadOnly Property FaceNormal As ICVector4d
        Get
            Select Case m_iIndex
                Case 0 : Return New ICVector4d(0, -1, 0)
                Case 1 : Return New ICVector4d(1, 0, 0)
                Case 2 : Return New ICVector4d(0, 1, 0)
                Case Else : Return New ICVector4d(-1, 0, 0)
            End Select
        End Get
    End Property

    Public ReadOnly Property VecNormal As ICVector4d
        Get
            Return FaceNormal
        End Get
    End Property

    ''' <summary>The cut length of the band (edge length with its overdimension) and its thickness.</summary>
    Public Function getMisuraSezionataOfBorder(ByRef dLength As Double, ByRef dS As Double) As Boolean
        dLength = Length + ValueOf(OverdimValueL)
        dS = Thickness
        Return IsActive
    End Function

    ''' <summary>Writes this border's data to the panel's element.</summary>
    Public Sub SetBorderInformation()
        m_cPanel.StoreBorder(Me)
    End Sub

    Friend Overrides Sub Load(ByVal cIZElement As Object)
        MyBase.Load(cIZElement)
        Dim cStore As AttributeStore = AttributeStore.Open(cIZElement, SetName)
        If cStore Is Nothing Then Return
        Order = cStore.GetInteger("Order", 0)
        StartPlaceMode = cStore.GetInteger("StartPlaceMode", 0)
        EndPlaceMode = cStore.GetInteger("EndPlaceMode", 0)
    End Sub

    Friend Overrides Sub Store(ByVal cIZElement As Object)
        MyBase.Store(cIZElement)
        Dim cStore As AttributeStore = AttributeStore.OpenOrCreate(cIZElement, SetName)
        cStore.SetValue("Order", Order)
        cStore.SetValue("StartPlaceMode", StartPlaceMode)
        cStore.SetValue("EndPlaceMode", EndPlaceMode)
    End Sub

End Class
