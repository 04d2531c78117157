Imports IronCADHost
Imports SollaTra

''' <summary>BackupParams: the expressions of a shape saved and written back after a change.</summary>
Public Class BackupParamsTests
    Inherits HostTest

    <Fact>
    Public Sub Restore_WritesBackTheSavedExpressions()
        Dim rail = Elem("30")
        ParamUtils.SetLengthParamInShape(rail.Shape, "OffsetY", 0, "10 + 5")
        JalsarioMain.Utils.SetShapeExpressionPositionX(rail.Shape, "100 + 20")

        ' The backup is taken after the expressions are set, so it holds "10 + 5" for OffsetY and
        ' "100 + 20" for position X.
        Dim cBackup As New BackupParams(rail.Shape)
        cBackup.SetColSetParamOnPart(Nothing)

        ParamUtils.SetLengthParamInShape(rail.Shape, "OffsetY", 0, "99")
        JalsarioMain.Utils.SetShapeExpressionPositionX(rail.Shape, "1")
        ' The restore writes the saved expressions onto the given shape, replacing "99" and "1".
        cBackup.RestoreParams(rail.Shape)

        Dim dValue As Double, strExpression As String = ""
        ParamUtils.GetParamInShape(rail.Shape, "OffsetY", dValue, strExpression)
        Assert.Equal("10 + 5", strExpression)
        ' Position X is read from the shape's first position component.
        Dim pos = rail.Shape.Components(DordaTra.EyeShapeComponentTypes.triPosition)(1)
        Assert.Equal("100 + 20", pos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression)
    End Sub

    <Fact>
    Public Sub Restore_KeepsExpressionsThatWereEmpty()
        Dim rail = Elem("30")
        Dim cBackup As New BackupParams(rail.Shape)
        cBackup.ExportHmt(Nothing)

        ParamUtils.SetLengthParamInShape(rail.Shape, "OffsetZ", 0, "7")
        ' OffsetZ had no expression when the backup was taken, so the restore keeps the "7"
        ' written afterwards.
        cBackup.RestoreParams()

        Dim dValue As Double, strExpression As String = ""
        ParamUtils.GetParamInShape(rail.Shape, "OffsetZ", dValue, strExpression)
        Assert.Equal("7", strExpression)
    End Sub

End Class
