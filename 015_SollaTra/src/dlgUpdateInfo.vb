''' <summary>
''' Holds the CAD application reference set through a write-only property and rescales button images
''' for DPI on load. A private routine recentres the dialog on the CAD frame along any axis where
''' the dialog's position lies outside the frame.
''' </summary>
Public Class dlgUpdateInfo

    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp                      'Reference to CAD

    'Write only
    Public WriteOnly Property ICBaseApp() As interop.ValvaVik.IZBaseApp
        Set(ByVal Value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = Value
        End Set
    End Property

    '=============================================================================================================
    ' Sub of private type
    '=============================================================================================================
    '*************************************************************************************************************
    'Name           : SetDialogPosition
    'Purpose        : Procedure imposta la posizione del dlg rispetto al Frame della CAD
    'Returns        : Void
    '*************************************************************************************************************
    Private Sub SetDialogPosition()
        ' Any failure, such as an unset application reference, is swallowed and the dialog keeps
        ' its position.
        Try
            Dim cIZFrame As interop.ValvaVik.IZFrame

            cIZFrame = m_cIZBaseApp.Frame
            Dim iWLeft As Int32
            Dim iWTop As Int32
            Dim iWRight As Int32
            Dim iWBottom As Int32
            Dim iLeft As Int32
            Dim iTop As Int32

            ' Out arguments are ordered left, bottom, right, top, so the vertical check treats
            ' iWBottom as the lower bound.
            cIZFrame.GetWindowRect(iWLeft, iWBottom, iWRight, iWTop)
            iLeft = Me.Left
            iTop = Me.Top
            If (iLeft < iWLeft) Or (iLeft > iWRight) Then
                ' Example: a frame from 0 to 1000 and a dialog 200 wide give 500 - 100 = 400; the
                ' Double result is rounded to Int32.
                iLeft = (iWLeft + iWRight) / 2 - (Me.Width) / 2
            End If
            If (iTop > iWTop) Or (iTop < iWBottom) Then
                iTop = (iWTop + iWBottom) / 2 - (Me.Height) / 2
            End If
            Me.Left = iLeft
            Me.Top = iTop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dlgUpdateInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Ridimensiona le immagini dei bottoni
        Call HighDpiHelper.AdjustControlImagesDpiScale(Me)

    End Sub
End Class
