Imports System.Reflection

''' <summary>
''' Answers the modal windows the jobs open (the program's dialogs, message boxes, the save-file
''' dialog) from a timer that runs inside their message loop, as a user at the screen would.
''' The test projects that drive dialogs share it (each links this file).
''' </summary>
Friend Class DialogDriver
    Implements IDisposable

    Private ReadOnly m_cTimer As New Timer()
    Private ReadOnly m_cAnswers As New List(Of Func(Of Form, Boolean))
    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        m_cTimer.Interval = 100
        AddHandler m_cTimer.Tick, AddressOf OnTick
        m_cTimer.Start()
    End Sub

    ''' <summary>Adds an answer for the next window of type T: act on it, then it is done.</summary>
    Public Function Answer(Of T As Form)(ByVal act As Action(Of T)) As DialogDriver
        m_cAnswers.Add(Function(f As Form)
                           If Not TypeOf f Is T Then Return False
                           ' Run after this tick, so that a modal window the answer opens gets
                           ' its own answer from the next ticks.
                           f.BeginInvoke(New Action(Sub() act(DirectCast(f, T))))
                           Return True
                       End Function)
        Return Me
    End Function

    ''' <summary>Accepts the next save-file dialog with the file name it suggests, or with strFile.</summary>
    Public Function AcceptSave(Optional ByVal strFile As String = Nothing) As DialogDriver
        m_cAnswers.Add(Function(f As Form)
                           ' Under Mono the common dialogs show in a CommonDialog+DialogForm.
                           If Not f.GetType().FullName.Contains("CommonDialog") Then Return False
                           Dim cCombo = FindControls(Of ComboBox)(f).FirstOrDefault(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                           If strFile IsNot Nothing AndAlso cCombo IsNot Nothing Then cCombo.Text = strFile
                           Dim cButton = FindControls(Of Button)(f).First(Function(b) b.Text.Replace("&", "") = "Save")
                           cButton.PerformClick()
                           Return True
                       End Function)
        Return Me
    End Function

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(MessageText(f))
                f.DialogResult = DialogResult.OK
                f.Close()
                Continue For
            End If
            For Each a In m_cAnswers.ToList()
                If a(f) Then
                    m_cAnswers.Remove(a)
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi Is Nothing Then Return f.Text
        Return CStr(fi.GetValue(f))
    End Function

    Friend Shared Iterator Function FindControls(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Yield DirectCast(c, T)
            For Each d In FindControls(Of T)(c)
                Yield d
            Next
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_cTimer.Stop()
        m_cTimer.Dispose()
    End Sub
End Class
