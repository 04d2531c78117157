''' <summary>
''' One drawer body configuration (attribute set GARDENIADrawerConfig_n): the body to use for
''' drawers up to the given depth, height and width.
''' </summary>
Public Class DrawerConfig

    Private m_dUntilDepth As Double
    Private m_dUntilHeight As Double
    Private m_dUntilWidth As Double
    Private m_strBodyDrawer As String

    Public Sub New(ByVal dDepth As Double, ByVal dHeight As Double, ByVal dWidth As Double, ByVal strBodyDrawer As String)
        m_dUntilDepth = dDepth
        m_dUntilHeight = dHeight
        m_dUntilWidth = dWidth
        m_strBodyDrawer = strBodyDrawer
    End Sub

    Public ReadOnly Property UntilDepth() As Double
        Get
            Return m_dUntilDepth
        End Get
    End Property

    Public ReadOnly Property UntilHeight() As Double
        Get
            Return m_dUntilHeight
        End Get
    End Property

    Public ReadOnly Property UntilWidth() As Double
        Get
            Return m_dUntilWidth
        End Get
    End Property

    Public ReadOnly Property BodyDrawer() As String
        Get
            Return m_strBodyDrawer
        End Get
    End Property

End Class
