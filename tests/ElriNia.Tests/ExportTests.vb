Imports IronCADHost
Imports interop.ValvaVik

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ExportTests
    Implements IDisposable

    Private ReadOnly m_strScene As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample", "kitchen.scene.xml")

    Public Sub New()
        Host.Start(m_strScene)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Stop()
    End Sub

    <Fact>
    Public Sub ExportPart_ReturnsTheIniTextOfThePart()
        Dim cElement As IZElement = Host.Find("Side left")
        Dim objTShape As Object = Host.Find("Side left").TreeShape
        Using driver As New DialogDriver
            Dim sb = New ElriNia.ExportToQCAM().ExportPart(cElement, objTShape)
            Console.WriteLine(sb.ToString)
            Console.WriteLine(String.Join(vbLf, driver.Messages))
        End Using
    End Sub
End Class
