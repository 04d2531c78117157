Imports System.IO
Imports IronCADHost
Imports HostScene
Imports interop.ValvaVik
Imports SollaTra

''' <summary>The jobs the host calls on SollaTra.HardwareParametric, on the sample cabinet and rail.</summary>
Public Class ParametricTests
    Inherits HostTest

    Private Shared Function Param(ByVal e As SceneElement, ByVal strName As String, Optional ByRef strExpression As String = "") As Double
        Dim dValue As Double
        ParamUtils.GetParamInShape(e.Shape, strName, dValue, strExpression)
        Return dValue
    End Function

    <Fact>
    Public Sub DropHook_PlacesTheRailBetweenThePanels()
        Host.DropOnShape("30", Host.Hook("Bottom", face:=2))

        Dim rail = Elem("30")
        Assert.Same(Elem("Base cabinet 600"), rail.Parent)
        Dim strSideLeft As String = JalsarioMain.Utils.GetShapePathSystemName(Elem("Side left").Shape)
        Dim strSideRight As String = JalsarioMain.Utils.GetShapePathSystemName(Elem("Side right").Shape)
        Dim strTop As String = JalsarioMain.Utils.GetShapePathSystemName(Elem("Top").Shape)
        Dim pos = rail.Shape.Components(DordaTra.EyeShapeComponentTypes.triPosition)(1)
        Assert.Equal("Parent\" & strSideLeft & "\Position\X + Parent\" & strSideLeft & "\Shape1\Params\S", pos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression)
        Assert.StartsWith("Parent\" & strTop & "\Position\Z", pos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Expression)
        Dim strLength As String = ""
        Param(rail, "HWLength", strLength)
        Assert.StartsWith("Parent\" & strSideRight & "\Position\X - Parent\" & strSideLeft & "\Position\X", strLength)
    End Sub

    <Fact>
    Public Sub DropHook_OffAShape_RemovesTheRail()
        Host.DropOnShape("30", Host.Hook())
        Assert.Null(App.ActiveSceneDoc.Find(30))
    End Sub

    <Fact>
    Public Sub PostUpdate_NamesTheRailAfterItsLength()
        Dim rail = Elem("30")
        ParamUtils.SetLengthParamInShape(rail.Shape, "HWLength", 564, "")
        Host.PostUpdate("30")
        Assert.Equal("RailL=564", rail.Name)
        Assert.Equal("Hanging railL=564", rail.BOMDescription)

        ' A later update replaces the length.
        ParamUtils.SetLengthParamInShape(rail.Shape, "HWLength", 420.257, "")
        Host.PostUpdate("30")
        Assert.Equal("RailL=420.26", rail.Name)
    End Sub

    <Fact>
    Public Sub DblClick_WithoutLicenceFile_OpensNothing()
        Dim cMessages = CaptureMessages(Sub() Host.DoubleClick("30"))
        Assert.Empty(cMessages)
        Assert.Null(OpenForm(Of dlgHWParamPos)())
    End Sub

    <Fact>
    Public Sub PositionDialog_EditsTheOffsets()
        ' What DblClick opens once its licence check passes.
        Dim rail = Elem("30")
        Dim dlg As New dlgHWParamPos
        dlg.HWShape = rail.Shape
        dlg.Show(Host.Frame)
        Application.DoEvents()

        dlg.txtOffsetY.Text = "12.5"
        dlg.txtOffsetZ.Text = "40"
        dlg.btnOk.PerformClick()

        Assert.Equal(12.5, Param(rail, "OffsetY"))
        Assert.Equal(40.0, Param(rail, "OffsetZ"))
    End Sub

    <Fact>
    Public Sub AddBehaviour_BehindTheLicenceCheck_MakesAShapeParametricHardware()
        ' What OnDragDropAddBehaviorToHW does once its licence check passes.
        Dim side = Elem("Side left")
        ParamUtils.SetLengthParamInShape(side.Shape, "HWLength", 100, "")
        Dim cParametric As New HardwareParametric
        GetType(HardwareParametric).GetMethod("SetBehaviorToElement", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cParametric, {side.Shape})

        Assert.Equal("{33A11B63-8DAD-431B-9907-078207A1E2C0}", CStr(side.Shape.Components(DordaTra.EyeShapeComponentTypes.triAddOn)(1).Variable(DordaTra.EyeAddOnComponentVariables.triClassID).Value))
        Assert.True(ParamUtils.DoesParameterExist(side.Shape, "OffsetY"))
        Assert.True(ParamUtils.DoesParameterExist(side.Shape, "OffsetZ"))
    End Sub

    <Fact>
    Public Sub DropHook_WithoutASidePanel_RemovesTheRail()
        Elem("Side right").Remove()
        Dim cMessages = CaptureMessages(Sub() Host.DropOnShape("30", Host.Hook("Bottom", face:=2)))

        ' No hollow space between two sides: the rail is taken away with the bad-selection message.
        Assert.Null(App.ActiveSceneDoc.Find(30))
        Assert.Single(cMessages)
    End Sub

End Class
