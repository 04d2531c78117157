' Stand-in for the maker's drill library (GARDENIADrill.Drill, also named OKEDrill.Drill). Hardware
' models carry drill features: features whose name contains "DRILL" (e.g. "HWDrill_1"), cylinders
' that show where the hardware needs a hole. Drilling cuts, into each panel such a feature reaches,
' a hole: a turned feature of the panel named "HOLE_HWDRILL_<n>", marked in its variable component
' with names "IPRODrill" / "HWDrillHole", number 0 = tsid of the hardware component that made it,
' number 1 = system id of its hardware assembly, 21 = diameter, 22 = depth.

Public Class Drill

    Private m_iNumHoles As Integer

    ''' <summary>Holes cut by the last ApplyDrills or StartDrillElaborationToTShape.</summary>
    Public ReadOnly Property NumHoles As Integer
        Get
            Return m_iNumHoles
        End Get
    End Property

    ''' <summary>
    ''' Cuts into the part the holes of the hardware's drill features that reach it, after removing
    ''' the holes this hardware had cut there before. strCabPath (system ids of the cabinet path)
    ''' names the cabinet the part and hardware belong to. Returns the number of holes cut.
    ''' </summary>
    Public Function ApplyDrills(ByVal objTShapePart As Object, ByVal objTShapeHW As Object, ByVal strCabPath As String) As Integer
        Throw New NotImplementedException("ApplyDrills: waits for the host stand-in")
    End Function

    ''' <summary>Drills every panel below the tree shape (or the page's root shape) with all the hardware below it.</summary>
    Public Sub StartDrillElaborationToTShape(ByVal objTShape As Object)
        Throw New NotImplementedException("StartDrillElaborationToTShape: waits for the host stand-in")
    End Sub

    ''' <summary>Removes every hardware hole of the panels below the tree shape.</summary>
    Public Sub RemoveDrillHoles(ByVal objTShape As Object)
        Throw New NotImplementedException("RemoveDrillHoles: waits for the host stand-in")
    End Sub

    ''' <summary>Removes, in the whole scene, the holes that this hardware component cut.</summary>
    Public Sub RemoveDrillHolesCreatedByTShape(ByVal objTShapeHWComponent As Object)
        Throw New NotImplementedException("RemoveDrillHolesCreatedByTShape: waits for the host stand-in")
    End Sub

    ''' <summary>
    ''' Removes, in the panel, the holes of the hardware assembly with that system id and the holes
    ''' whose hardware component no longer exists.
    ''' </summary>
    Public Sub RemoveUnusedDrillShapes(ByVal objTShapePart As Object, ByVal lHWSystemID As Int64)
        Throw New NotImplementedException("RemoveUnusedDrillShapes: waits for the host stand-in")
    End Sub

End Class
