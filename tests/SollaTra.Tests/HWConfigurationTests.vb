Imports SollaTra

''' <summary>The placement rule of a hardware configuration (HWConfiguration.CalculateValues).</summary>
Public Class HWConfigurationTests

    Private Shared Function Config(ByVal iMode As Integer, ByVal dStep As Double, ByVal dD0 As Double, ByVal dD1 As Double, ByVal iCount As Integer, Optional ByVal bOptimized As Boolean = False) As HWConfiguration
        Dim c As New HWConfiguration
        c.Mode = iMode
        c.StepDist = dStep
        c.StartDistance = dD0
        c.EndDistance = dD1
        c.Elements = iCount
        c.Optimized = bOptimized
        Return c
    End Function

    <Fact>
    Public Sub StepGiven_OptimizedFillsThePanelAndLeavesTheRestAtTheEnd()
        Dim c = Config(0, 20, 10, 0, 1, True)
        Assert.True(c.CalculateValues(100))
        Assert.Equal(5, c.Elements)
        Assert.Equal(10.0, c.EndDistance, 6)
    End Sub

    <Fact>
    Public Sub Centred_SpreadsTheElementsAroundTheMiddle()
        Dim c = Config(1, 20, 0, 0, 3)
        Assert.True(c.CalculateValues(100))
        Assert.Equal(30.0, c.StartDistance, 6)
        Assert.Equal(30.0, c.EndDistance, 6)

        c = Config(1, 20, 0, 0, 4)
        c.CalculateValues(100)
        Assert.Equal(20.0, c.StartDistance, 6)

        c = Config(1, 20, 0, 0, 1)
        c.OffsetFromCenter = 5
        c.CalculateValues(100)
        Assert.Equal(55.0, c.StartDistance, 6)
    End Sub

    <Fact>
    Public Sub StartAndEndGiven_TheStepFollowsTheCount()
        Dim c = Config(2, 1, 10, 10, 5)
        Assert.True(c.CalculateValues(100))
        Assert.Equal(20.0, c.StepDist, 6)
    End Sub

    <Fact>
    Public Sub MinimumStep_TheStepIsAMultipleOfTheGivenOne()
        Dim c = Config(3, 10, 10, 10, 4)
        Assert.True(c.CalculateValues(100))
        Assert.Equal(20.0, c.StepCalculated, 6)
        Assert.Equal(10.0, c.StepDist, 6)

        ' A gap shorter than one step cannot be placed.
        Assert.False(Config(3, 50, 10, 10, 4).CalculateValues(100))
    End Sub

    <Fact>
    Public Sub CountGiven_TheStepIsCalculated()
        Dim c = Config(4, 1, 10, 10, 5)
        Assert.True(c.CalculateValues(100))
        Assert.Equal(20.0, c.StepCalculated, 6)
    End Sub

    <Fact>
    Public Sub NoLength_NothingIsCalculated()
        Dim c = Config(0, 20, 10, 0, 2)
        Assert.False(c.CalculateValues(0))
    End Sub

    <Fact>
    Public Sub InvalidValues_KeepThePreviousOnes()
        Dim c = Config(0, 20, 10, 5, 2)
        c.StepDist = 0
        c.Elements = 0
        c.StartDistance = -1
        c.EndDistance = -1
        Assert.Equal(20.0, c.StepDist)
        Assert.Equal(2, c.Elements)
        Assert.Equal(10.0, c.StartDistance)
        Assert.Equal(5.0, c.EndDistance)
    End Sub

    <Fact>
    Public Sub MinimumStep_TheStepFitsTheGap()
        ' Length 100, D0 = D1 = 10, four elements: each gap is 26.67, so three steps of 9 fit.
        Dim c = Config(3, 9, 10, 10, 4)
        Assert.True(c.CalculateValues(100))
        Assert.Equal(18.0, c.StepCalculated, 6)
    End Sub

End Class
