' Stand-in for the maker's panel library (see PanelBase.vb): the three kinds of panel.

''' <summary>A panel (shape marked "PROPanel…"), its data in the set "OKEPanello".</summary>
Public Class Pannello
    Inherits PanelBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal objShape As Object)
        MyBase.New(objShape)
    End Sub

    ''' <summary>From the panel's shape and element, in either order.</summary>
    Public Sub New(ByVal objFirst As Object, ByVal objSecond As Object)
        MyBase.New(objFirst, objSecond)
    End Sub

    Protected Overrides ReadOnly Property SetName As String
        Get
            Return "OKEPanello"
        End Get
    End Property

    Protected Overrides ReadOnly Property KindMarker As String
        Get
            Return "PROPanel"
        End Get
    End Property

End Class

''' <summary>A generic panel (any part turned into a panel, marked "PanelGeneric"), its data in the set "OKEPanelloGeneric".</summary>
Public Class Generic
    Inherits PanelBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal objShape As Object)
        MyBase.New(objShape)
    End Sub

    Public Sub New(ByVal objFirst As Object, ByVal objSecond As Object)
        MyBase.New(objFirst, objSecond)
    End Sub

    Protected Overrides ReadOnly Property SetName As String
        Get
            Return "OKEPanelloGeneric"
        End Get
    End Property

    Protected Overrides ReadOnly Property KindMarker As String
        Get
            Return "PanelGeneric"
        End Get
    End Property

    ''' <summary>
    ''' Turns a part into a generic panel: the shape is marked as one and its element gets the
    ''' panel's attribute sets (no material yet, covers and borders off).
    ''' </summary>
    Public Sub StartCreationOfGenericPanel(ByVal objShape As Object)
        m_objShape = objShape
        m_cIZElement = Utils.XformShapeToIZElement(objShape)
        MarkShape(objShape)
        StorePanelInformations()
        For i As Integer = 0 To 1
            StoreCover(Cover(i))
        Next
        For i As Integer = 0 To 3
            StoreBorder(Borders(i))
        Next
        objShape.update()
    End Sub

End Class

''' <summary>A curved panel (marked "PanelCurved"), its data in the set "OKEPanelloCurved".</summary>
Public Class Curved
    Inherits PanelBase

    Public Sub New(ByVal objFirst As Object, ByVal objSecond As Object)
        MyBase.New(objFirst, objSecond)
    End Sub

    Protected Overrides ReadOnly Property SetName As String
        Get
            Return "OKEPanelloCurved"
        End Get
    End Property

    Protected Overrides ReadOnly Property KindMarker As String
        Get
            Return "PanelCurved"
        End Get
    End Property

End Class
