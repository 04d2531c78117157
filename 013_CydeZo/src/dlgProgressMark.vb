''' <summary>
''' Places the dialog over the host application's frame. Set the write-only property before Load. On
''' Load, control images are scaled for DPI, then each axis where the dialog's corner falls outside
''' the frame is recentred.
''' </summary>
Public Class dlgProgressMark

    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp
    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal Value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = Value
        End Set
    End Property

    Private Sub SetDialogPosition()
        ' Any failure, such as the host object never being set, leaves the dialog where it is.
        Try
            Dim cIZFrame As interop.ValvaVik.IZFrame = m_cIZBaseApp.Frame
            Dim m_Left As Integer
            Dim m_Bottom As Integer
            Dim m_Right As Integer
            Dim m_Top As Integer
            cIZFrame.GetWindowRect(m_Left, m_Top, m_Right, m_Bottom)

            ' Correzioni X
            Dim m_x As Integer = Me.Left
            Dim m_y As Integer = Me.Top

            ' Only the top-left corner is tested. For example, a frame spanning 0 to 800 and a
            ' dialog 200 wide at Left 900 give x = 400 - 100 = 300.
            If m_x < m_Left Or m_x > m_Right Then
                m_x = CInt((m_Left + m_Right) / 2 - Me.Width / 2)
            End If
            ' Correzione Y
            If m_y > m_Bottom Or m_y < m_Top Then
                m_y = CInt((m_Bottom + m_Top) / 2 - Me.Height / 2)
            End If


            Me.Left = m_x
            Me.Top = m_y

        Catch ex As Exception

        End Try
    End Sub

    Private Sub dlgProgressMark_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HighDpiHelper.AdjustControlImagesDpiScale(Me)
        SetDialogPosition()
    End Sub
End Class
