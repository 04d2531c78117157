Imports IronCADHost
Imports SollaTra

''' <summary>
''' The conversion between the placement expressions the user reads ("S/2", "[1.2]S") and the
''' host's expressions (Parser, through the hardware placed on the left side).
''' </summary>
Public Class ParserTests
    Inherits HostTest

    Private ReadOnly m_cHardware As Hardware

    Public Sub New()
        Host.DropOnShape("20", Host.Hook("Side left", face:=6))
        m_cHardware = New Hardware(Elem("20").Shape)
        Assert.True(m_cHardware.EditHWAssembly(Elem("20").TreeShape))
    End Sub

    <Fact>
    Public Sub PanelMeasures_BecomeExpressionsOfThePanel()
        Dim strPanel As String = Elem("Side left").Shape.SystemName
        Assert.Equal("Parent\" & strPanel & "\Shape1\Params\S/2", m_cHardware.ConvertStringToExpression("S/2"))
        Assert.Equal("Parent\" & strPanel & "\Shape1\Params\H-37", m_cHardware.ConvertStringToExpression("H-37"))
        Assert.Equal("32", m_cHardware.ConvertStringToExpression("32"))
        Assert.Equal("", m_cHardware.ConvertStringToExpression(""))
    End Sub

    <Fact>
    Public Sub Expressions_ReadAsThePathOfIdsFromTheCabinet()
        ' Cabinet 1, panel group 12, panel 2.
        Assert.Equal("[1.12.2]S/2", m_cHardware.ConvertExpressionToReadable(m_cHardware.ConvertStringToExpression("S/2")))
        Assert.Equal("32", m_cHardware.ConvertExpressionToReadable("32"))
    End Sub

    <Fact>
    Public Sub ReadableLinks_GoThereAndBack()
        Dim strExpression As String = m_cHardware.ConvertStringToExpression("[1.2]S")
        Assert.StartsWith("Parent\", strExpression)
        Assert.EndsWith("\Shape1\Params\S", strExpression)
        Assert.Equal("[1.2]S", m_cHardware.ConvertExpressionToReadable(strExpression))
    End Sub

    <Fact>
    Public Sub ReadableLinks_ToAShapesOwnParameter_GoThereAndBack()
        ' Larg is a parameter of shape 2 itself, not of its Shape1 like S, H and L.
        Dim strExpression As String = m_cHardware.ConvertStringToExpression("[1.2]Larg")
        Assert.EndsWith("\Shape2\Params\Larg", strExpression)
        Assert.Equal("[1.2]Larg", m_cHardware.ConvertExpressionToReadable(strExpression))
    End Sub

End Class
