Imports IronCADHost
Imports GalleDex
Imports ICAOCommon

''' <summary>
''' The drop placement LibraryMgr builds behind its licence check (setPositionOnShape): a
''' reference axis at the origin turned onto the hit face's normal at the pick point.
''' </summary>
Public Class PositionTests
    Inherits HostTest

    ''' <summary>
    ''' Face 2 is the top (normal Z), face 6 the +X side: an X normal takes Z as reference axis.
    ''' Under a selected group the result stays as computed (no global transform).
    ''' </summary>
    <Theory>
    <InlineData(2, 0.0, -1.0, 0.0)>
    <InlineData(6, 0.0, 1.0, 0.0)>
    Public Sub SetPositionOnShape_TurnsTheReferenceAxisOntoTheHitNormal(ByVal iFace As Integer, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double)
        Dim hook = Host.Hook("Side left", face:=iFace)
        Dim objGroup As Object = Host.Find("Base cabinet 600").Shape
        Dim cPos As New ICVector4d, cRot As New ICVector4d, dAngle As Double
        Dim args() As Object = {hook, objGroup, cPos, cRot, dAngle}
        GetType(LibraryMgr).GetMethod("setPositionOnShape", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New LibraryMgr, args)
        cPos = args(2) : cRot = args(3) : dAngle = args(4)

        ' The element dropped goes to the picked point.
        Assert.Equal({hook.HitElement.PickPointX, hook.HitElement.PickPointY, hook.HitElement.PickPointZ}, {cPos.X, cPos.Y, cPos.Z}, New RoundedComparer)
        Assert.Equal({rx, ry, rz, 90.0}, {cRot.X, cRot.Y, cRot.Z, dAngle}, New RoundedComparer)
    End Sub

    ''' <summary>Dropped in the scene itself, the placement goes up the hit part's parents to global coordinates.</summary>
    <Fact>
    Public Sub SetPositionOnShape_InTheScene_GoesToTheGlobalPoint()
        Dim hook = Host.Hook("Side right", face:=2)
        Dim objPage As Object = Host.Find("Side right").Shape.Page
        Dim cPos As New ICVector4d, cRot As New ICVector4d, dAngle As Double
        Dim args() As Object = {hook, objPage.shape, cPos, cRot, dAngle}
        GetType(LibraryMgr).GetMethod("setPositionOnShape", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New LibraryMgr, args)
        cPos = args(2)

        ' Side right stands 582 mm along X in the cabinet.
        Assert.Equal({hook.HitElement.PickPointX + 582, hook.HitElement.PickPointY, hook.HitElement.PickPointZ}, {cPos.X, cPos.Y, cPos.Z}, New RoundedComparer)
    End Sub

    Private Class RoundedComparer
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(a As Double, b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(a - b) < 0.000001
        End Function
        Public Overloads Function GetHashCode(a As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class

End Class
