' Writes one 2D profile element of a part to a pipe-delimited text stream, turning each curve of
' the profile into records placed in the part's coordinate frame. The element is first turned into
' a shape. That shape's position is converted to part coordinates, multiplied by m_cMtrx and
' reduced by m_cOriginPt, and the result is written as POrg and added to every exported point.
' Circles, arcs and lines are written from their exact data, with distances converted to feet.
' Ellipses, elliptical arcs, fillets, and the spline, polyline and not-supported kinds are sampled
' by EvaluateProfile and written as chains of line segments between begin and end markers. Every
' point passes through the same chain: sizebox-to-parent matrix, ConvertPointToPartCoordinates,
' m_cMtrx, then the POrg offset. Any failure inside the Try shows a message box and makes the
' function return False.
Imports ICAOCommon
Imports System.IO
Imports ZCAD = interop.ValvaVik

Partial Public Class ExportQGeometry
    ''' <summary>
    ''' Gestione dei profili delle Parti
    ''' </summary>
    Private Function ExportPart2DProfile(ByVal cIZElement As ZCAD.IZElement, ByVal cStreamWriter As StreamWriter) As Boolean
        ' Starts False and becomes True only after every curve id has been processed; the Catch
        ' sets it back to False.
        Dim bFunRetVal As Boolean

        ' Holds m_cOriginPt, which is subtracted once from the shape position; curve points
        ' receive it only indirectly, through the POrg offset added to them.
        Dim cOriginPoint As ICVector4d
        Dim cVect As New ICVector4d, cTrf As New ICVector4d
        Dim mTmpMtrx As New ICMatrix4d
        bFunRetVal = False

        Dim dOutX As Double
        Dim dOutY As Double
        Dim dOutZ As Double
        Dim objTShape
        ' This conversion runs before the Try, so an exception here reaches the caller directly,
        ' with no message box and no False return.
        objTShape = Utils.XformIZElementToTShape(m_objICPage, cIZElement)
        Dim objICShape
        ' The instance shape is late-bound. It supplies the sizebox matrix and the position, and
        ' it is the source shape for every ConvertPointToPartCoordinates call below.
        objICShape = objTShape.instanceshape
        Try
            cOriginPoint = m_cOriginPt


            Dim cICShape As New ICShape
            cICShape.Shape = objICShape
            ' Maps profile-local points into the shape's parent space. It is applied first to
            ' every curve point, but not to the shape position used for POrg.
            mTmpMtrx = cICShape.SizeboxToParentTransform

            ' Fills the three ByRef outputs. dOutX and dOutY are reused later as scratch for curve
            ' coordinates, so the position must be copied into cTrf before the loop starts.
            Utils.GetShapePosition(objICShape, dOutX, dOutY, dOutZ)

            cTrf.SetPosition(dOutX, dOutY, dOutZ)
            ' The position goes through part coordinates, then m_cMtrx, then loses the origin. For
            ' example, (10,5,0) after m_cMtrx with origin (2,1,0) gives cTrf (8,4,0); a curve
            ' point transformed to (1,1,0) is then written as (9,5,0).
            cTrf = ConvertPointToPartCoordinates(cTrf, objICShape, m_objTShapePart.InstanceShape)
            cTrf = m_cMtrx.MultiplyByVector(cTrf)
            cTrf.SubtractVector(cOriginPoint)

            Dim cUtils As New UnitUtils
            ' The assignment casts the element to the profile interface; if the element does not
            ' support it, the exception is raised inside the Try and handled by the Catch.
            Dim m_ZCProfile As ZCAD.IZProfile = cIZElement

            Dim objArrayCurveIDC As Object
            ' Returned as a plain Object and indexed late-bound; a Nothing result makes the
            ' .length access below throw into the Catch.
            objArrayCurveIDC = m_ZCProfile.GetCurveIds

            ' The value written is the upper bound of the id array, its length minus one, so three
            ' ids write 2.
            cStreamWriter.WriteLine("NElementi|" & objArrayCurveIDC.length - 1)



            ' The origin record is X|Y|Z with no trailing separator, followed by a line break.
            cStreamWriter.Write("POrg|")
            ' FormatNumber uses m_iPrecision decimals, a leading zero, no parentheses for
            ' negatives and no digit grouping. Because no grouping commas can appear, the Replace
            ' only turns a comma decimal separator into a dot, so under a comma culture 1234.5 at
            ' precision 3 becomes "1234.500".
            cStreamWriter.Write(FormatNumber(cTrf.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
            cStreamWriter.Write(FormatNumber(cTrf.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
            cStreamWriter.Write(FormatNumber(cTrf.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
            cStreamWriter.WriteLine()


            ' These two vectors are shared by all cases and are replaced with new vectors before
            ' each use, so no coordinates carry over between curves.
            Dim cPtStart As New ICVector4d
            Dim cPtEnd As New ICVector4d

            ' i is zero-based and record labels use i + 1. A skipped curve type still uses up its
            ' number, so labels can have gaps, for example 1 then 3.
            For i As Integer = 0 To objArrayCurveIDC.length - 1
                Dim ID As Integer
                ID = objArrayCurveIDC(i)
                ' The curve type chooses between exact records (circle, arc, line) and sampled
                ' segment chains (all the other listed kinds).
                Select Case m_ZCProfile.GetCurveType(ID)
                    Case ZCAD.eZCurve2DType.Z_CURVE2D_CIRCLE
                        Dim objCenter As Object = Nothing
                        Dim ObjRadius As Double
                        ' Fills the center array and the radius through ByRef arguments; only
                        ' center elements 0 and 1 are read, because the profile is
                        ' two-dimensional.
                        m_ZCProfile.GetCircleData(ID, objCenter, ObjRadius)
                        ' Converts each distance from the page's IC_UNIT_DISTANCE_CUSTOM_3 unit to
                        ' feet, with m_objICPage passed to ConvertUnits.
                        dOutX = cUtils.ConvertUnits(m_objICPage, CDbl(objCenter(0)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        dOutY = cUtils.ConvertUnits(m_objICPage, CDbl(objCenter(1)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        Dim dRadius As Double
                        dRadius = cUtils.ConvertUnits(m_objICPage, ObjRadius, UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        Dim cPt As New ICVector4d
                        ' The center starts at Z = 0 in profile space and then passes through the
                        ' full transform chain used for every point.
                        cPt.SetPosition(dOutX, dOutY, 0)
                        cPt = mTmpMtrx.MultiplyByVector(cPt)
                        cPt = ConvertPointToPartCoordinates(cPt, objICShape, m_objTShapePart.InstanceShape)
                        cPt = m_cMtrx.MultiplyByVector(cPt)
                        ' Adds the POrg offset after the point's own transforms; cTrf already has
                        ' the origin removed, so it is not subtracted again here.
                        cPt.X = cPt.X + cTrf.X
                        cPt.Y = cPt.Y + cTrf.Y
                        cPt.Z = cPt.Z + cTrf.Z
                        ' Circle record: label|X|Y|Z|radius| with a trailing separator. The radius
                        ' is converted to feet but is not scaled by any of the matrices.
                        cStreamWriter.Write("Cerchio" & i + 1 & "|")
                        cStreamWriter.Write(FormatNumber(cPt.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPt.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPt.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(dRadius, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.WriteLine()

                    Case ZCAD.eZCurve2DType.Z_CURVE2D_ELLIPSE
                        ' Sampled record: a label with the curve number, a "#Start" marker line,
                        ' one line per segment, and an "End" marker line that has no '#'.
                        cStreamWriter.WriteLine("BSpline" & i + 1)
                        cStreamWriter.WriteLine("#Start Stroked BSpline")
                        Dim aIZVector3dCurvePoints() As ICAOCommon.ICVector4d
                        ' The sampled points are used as EvaluateProfile returns them, with no
                        ' ConvertUnits call here, unlike the circle, arc and line cases.
                        aIZVector3dCurvePoints = EvaluateProfile(m_ZCProfile, ID, m_iStrokeFactorBSplines)
                        Dim iLenght As Integer
                        ' n points give n - 1 segments. A single point writes only the two marker
                        ' lines; a Nothing array throws into the Catch.
                        iLenght = aIZVector3dCurvePoints.Length - 1
                        ' ii restarts at 1 for each sampled curve, so segment labels Linea1,
                        ' Linea2 repeat across curves and are independent of the i + 1 numbering
                        ' of plain lines.
                        For ii = 1 To iLenght
                            cPtStart = New ICVector4d
                            ' The start is point ii - 1 and the end is point ii. Each is
                            ' transformed separately, so an interior point is transformed twice,
                            ' once as an end and once as the next start.
                            cPtStart.SetPosition(aIZVector3dCurvePoints(ii - 1).X, aIZVector3dCurvePoints(ii - 1).Y, aIZVector3dCurvePoints(ii - 1).Z)
                            cPtStart = mTmpMtrx.MultiplyByVector(cPtStart)
                            cPtStart = ConvertPointToPartCoordinates(cPtStart, objICShape, m_objTShapePart.InstanceShape)
                            cPtStart = m_cMtrx.MultiplyByVector(cPtStart)
                            cPtStart.X = cPtStart.X + cTrf.X
                            cPtStart.Y = cPtStart.Y + cTrf.Y
                            cPtStart.Z = cPtStart.Z + cTrf.Z

                            cPtEnd = New ICVector4d
                            cPtEnd.SetPosition(aIZVector3dCurvePoints(ii).X, aIZVector3dCurvePoints(ii).Y, aIZVector3dCurvePoints(ii).Z)
                            cPtEnd = mTmpMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd = ConvertPointToPartCoordinates(cPtEnd, objICShape, m_objTShapePart.InstanceShape)
                            cPtEnd = m_cMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd.X = cPtEnd.X + cTrf.X
                            cPtEnd.Y = cPtEnd.Y + cTrf.Y
                            cPtEnd.Z = cPtEnd.Z + cTrf.Z

                            ' Segment record: label and six coordinates with no trailing
                            ' separator, unlike the plain line record written in the LINE case.
                            cStreamWriter.Write("Linea" & ii & "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Next
                        cStreamWriter.WriteLine("End Stroked BSpline")

                    Case ZCAD.eZCurve2DType.Z_CURVE2D_ELLIPTICALARC
                        ' Elliptical arcs produce exactly the same output as ellipses, including
                        ' the "BSpline" label and the markers.
                        cStreamWriter.WriteLine("BSpline" & i + 1)
                        cStreamWriter.WriteLine("#Start Stroked BSpline")
                        Dim aIZVector3dCurvePoints() As ICAOCommon.ICVector4d
                        aIZVector3dCurvePoints = EvaluateProfile(m_ZCProfile, ID, m_iStrokeFactorBSplines)
                        Dim iLenght As Integer
                        iLenght = aIZVector3dCurvePoints.Length - 1
                        For ii = 1 To iLenght
                            cPtStart = New ICVector4d
                            cPtStart.SetPosition(aIZVector3dCurvePoints(ii - 1).X, aIZVector3dCurvePoints(ii - 1).Y, aIZVector3dCurvePoints(ii - 1).Z)
                            cPtStart = mTmpMtrx.MultiplyByVector(cPtStart)
                            cPtStart = ConvertPointToPartCoordinates(cPtStart, objICShape, m_objTShapePart.InstanceShape)
                            cPtStart = m_cMtrx.MultiplyByVector(cPtStart)
                            cPtStart.X = cPtStart.X + cTrf.X
                            cPtStart.Y = cPtStart.Y + cTrf.Y
                            cPtStart.Z = cPtStart.Z + cTrf.Z

                            cPtEnd = New ICVector4d
                            cPtEnd.SetPosition(aIZVector3dCurvePoints(ii).X, aIZVector3dCurvePoints(ii).Y, aIZVector3dCurvePoints(ii).Z)
                            cPtEnd = mTmpMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd = ConvertPointToPartCoordinates(cPtEnd, objICShape, m_objTShapePart.InstanceShape)
                            cPtEnd = m_cMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd.X = cPtEnd.X + cTrf.X
                            cPtEnd.Y = cPtEnd.Y + cTrf.Y
                            cPtEnd.Z = cPtEnd.Z + cTrf.Z

                            cStreamWriter.Write("Linea" & ii & "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Next
                        cStreamWriter.WriteLine("End Stroked BSpline")

                    Case ZCAD.eZCurve2DType.Z_CURVE2D_FILLET
                        ' Fillets use their own "Fillet" label and markers but are sampled with
                        ' the same m_iStrokeFactorBSplines value.
                        cStreamWriter.WriteLine("Fillet" & i + 1)
                        cStreamWriter.WriteLine("#Start Stroked Fillet")
                        Dim aIZVector3dCurvePoints() As ICAOCommon.ICVector4d
                        aIZVector3dCurvePoints = EvaluateProfile(m_ZCProfile, ID, m_iStrokeFactorBSplines)
                        Dim iLenght As Integer
                        iLenght = aIZVector3dCurvePoints.Length - 1
                        For ii = 1 To iLenght
                            cPtStart = New ICVector4d
                            cPtStart.SetPosition(aIZVector3dCurvePoints(ii - 1).X, aIZVector3dCurvePoints(ii - 1).Y, aIZVector3dCurvePoints(ii - 1).Z)
                            cPtStart = mTmpMtrx.MultiplyByVector(cPtStart)
                            cPtStart = ConvertPointToPartCoordinates(cPtStart, objICShape, m_objTShapePart.InstanceShape)
                            cPtStart = m_cMtrx.MultiplyByVector(cPtStart)
                            cPtStart.X = cPtStart.X + cTrf.X
                            cPtStart.Y = cPtStart.Y + cTrf.Y
                            cPtStart.Z = cPtStart.Z + cTrf.Z

                            cPtEnd = New ICVector4d
                            cPtEnd.SetPosition(aIZVector3dCurvePoints(ii).X, aIZVector3dCurvePoints(ii).Y, aIZVector3dCurvePoints(ii).Z)
                            cPtEnd = mTmpMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd = ConvertPointToPartCoordinates(cPtEnd, objICShape, m_objTShapePart.InstanceShape)
                            cPtEnd = m_cMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd.X = cPtEnd.X + cTrf.X
                            cPtEnd.Y = cPtEnd.Y + cTrf.Y
                            cPtEnd.Z = cPtEnd.Z + cTrf.Z

                            cStreamWriter.Write("Linea" & ii & "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Next
                        cStreamWriter.WriteLine("End Stroked Fillet")

                    Case ZCAD.eZCurve2DType.Z_CURVE2D_ARC
                        ' GetArcData fills the center, radius and angles through ByRef arguments;
                        ' the existing note says the angles are in radians.
                        Dim ObjCenter As Object = Nothing
                        Dim ObjStartAngle As Double
                        Dim ObjEndAngle As Double
                        Dim ObjRadius As Double
                        'Radian only
                        m_ZCProfile.GetArcData(ID, ObjCenter, ObjRadius, ObjStartAngle, ObjEndAngle)
                        ' The center and radius are converted to feet exactly as in the circle
                        ' case.
                        dOutX = cUtils.ConvertUnits(m_objICPage, CDbl(ObjCenter(0)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        dOutY = cUtils.ConvertUnits(m_objICPage, CDbl(ObjCenter(1)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        Dim dRadius As Double
                        dRadius = cUtils.ConvertUnits(m_objICPage, ObjRadius, UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        Dim cPt As New ICVector4d
                        cPt.SetPosition(dOutX, dOutY, 0)
                        ' Only the center passes through the transform chain; the angles below are
                        ' not rotated by any matrix.
                        cPt = mTmpMtrx.MultiplyByVector(cPt)
                        cPt = ConvertPointToPartCoordinates(cPt, objICShape, m_objTShapePart.InstanceShape)
                        cPt = m_cMtrx.MultiplyByVector(cPt)
                        cPt.X = cPt.X + cTrf.X
                        cPt.Y = cPt.Y + cTrf.Y
                        cPt.Z = cPt.Z + cTrf.Z
                        ' Arc record: label|X|Y|Z|radius|start|end| with a trailing separator.
                        cStreamWriter.Write("Arco" & i + 1 & "|")
                        cStreamWriter.Write(FormatNumber(cPt.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPt.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPt.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(dRadius, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        ' The angles are written as GetArcData returned them, formatted with the
                        ' same precision and dot separator as the distances.
                        cStreamWriter.Write(FormatNumber(ObjStartAngle, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(ObjEndAngle, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.WriteLine()

                    Case ZCAD.eZCurve2DType.Z_CURVE2D_LINE
                        Dim ObjStartPoint As Object = Nothing
                        Dim ObjEndPoint As Object = Nothing
                        ' GetLineData fills start and end arrays; only elements 0 and 1 of each
                        ' are read.
                        m_ZCProfile.GetLineData(ID, ObjStartPoint, ObjEndPoint)
                        dOutX = cUtils.ConvertUnits(m_objICPage, CDbl(ObjStartPoint(0)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        dOutY = cUtils.ConvertUnits(m_objICPage, CDbl(ObjStartPoint(1)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        ' The end coordinates go into their own locals because dOutX and dOutY
                        ' already hold the start.
                        Dim dEndX As Double = cUtils.ConvertUnits(m_objICPage, CDbl(ObjEndPoint(0)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)
                        Dim dEndY As Double = cUtils.ConvertUnits(m_objICPage, CDbl(ObjEndPoint(1)), UnitUtils.ICUnit.IC_UNIT_DISTANCE_CUSTOM_3, UnitUtils.ICUnit.IC_UNIT_DISTANCE_FEET)

                        ' The start and the end each pass through the full chain: sizebox matrix,
                        ' part coordinates, m_cMtrx, POrg offset.
                        cPtStart = New ICVector4d
                        cPtStart.SetPosition(dOutX, dOutY, 0)
                        cPtStart = mTmpMtrx.MultiplyByVector(cPtStart)
                        cPtStart = ConvertPointToPartCoordinates(cPtStart, objICShape, m_objTShapePart.InstanceShape)
                        cPtStart = m_cMtrx.MultiplyByVector(cPtStart)
                        cPtStart.X = cPtStart.X + cTrf.X
                        cPtStart.Y = cPtStart.Y + cTrf.Y
                        cPtStart.Z = cPtStart.Z + cTrf.Z

                        cPtEnd = New ICVector4d
                        cPtEnd.SetPosition(dEndX, dEndY, 0)
                        cPtEnd = mTmpMtrx.MultiplyByVector(cPtEnd)
                        cPtEnd = ConvertPointToPartCoordinates(cPtEnd, objICShape, m_objTShapePart.InstanceShape)
                        cPtEnd = m_cMtrx.MultiplyByVector(cPtEnd)
                        cPtEnd.X = cPtEnd.X + cTrf.X
                        cPtEnd.Y = cPtEnd.Y + cTrf.Y
                        cPtEnd.Z = cPtEnd.Z + cTrf.Z


                        ' Plain line record: label with the curve number i + 1, six coordinates,
                        ' and a trailing separator.
                        cStreamWriter.Write("Linea" & i + 1 & "|")
                        cStreamWriter.Write(FormatNumber(cPtStart.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPtStart.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPtStart.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPtEnd.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPtEnd.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.Write(FormatNumber(cPtEnd.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                        cStreamWriter.WriteLine()

                    ' These kinds, including the not-supported one, are all sampled through
                    ' EvaluateProfile, so such a curve still produces output whenever
                    ' EvaluateProfile returns points for it.
                    Case ZCAD.eZCurve2DType.Z_CURVE2D_NOT_SUPPORTED,
                         ZCAD.eZCurve2DType.Z_CURVE2D_INTERPOLATION_SPLINE,
                         ZCAD.eZCurve2DType.Z_CURVE2D_BSPLINE,
                         ZCAD.eZCurve2DType.Z_CURVE2D_BEZIER,
                         ZCAD.eZCurve2DType.Z_CURVE2D_POLYLINE

                        ' Same label and marker format as the ellipse case.
                        cStreamWriter.WriteLine("BSpline" & i + 1)
                        cStreamWriter.WriteLine("#Start Stroked BSpline")
                        Dim aIZVector3dCurvePoints() As ICAOCommon.ICVector4d
                        ' Sampled with m_iStrokeFactorBSplines. The points are not unit-converted
                        ' here, but each one is transformed like every other point.
                        aIZVector3dCurvePoints = EvaluateProfile(m_ZCProfile, ID, m_iStrokeFactorBSplines)
                        Dim iLenght As Integer
                        iLenght = aIZVector3dCurvePoints.Length - 1
                        For ii = 1 To iLenght
                            cPtStart = New ICVector4d
                            cPtStart.SetPosition(aIZVector3dCurvePoints(ii - 1).X, aIZVector3dCurvePoints(ii - 1).Y, aIZVector3dCurvePoints(ii - 1).Z)
                            cPtStart = mTmpMtrx.MultiplyByVector(cPtStart)
                            cPtStart = ConvertPointToPartCoordinates(cPtStart, objICShape, m_objTShapePart.InstanceShape)
                            cPtStart = m_cMtrx.MultiplyByVector(cPtStart)
                            cPtStart.X = cPtStart.X + cTrf.X
                            cPtStart.Y = cPtStart.Y + cTrf.Y
                            cPtStart.Z = cPtStart.Z + cTrf.Z

                            cPtEnd = New ICVector4d
                            cPtEnd.SetPosition(aIZVector3dCurvePoints(ii).X, aIZVector3dCurvePoints(ii).Y, aIZVector3dCurvePoints(ii).Z)
                            cPtEnd = mTmpMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd = ConvertPointToPartCoordinates(cPtEnd, objICShape, m_objTShapePart.InstanceShape)
                            cPtEnd = m_cMtrx.MultiplyByVector(cPtEnd)
                            cPtEnd.X = cPtEnd.X + cTrf.X
                            cPtEnd.Y = cPtEnd.Y + cTrf.Y
                            cPtEnd.Z = cPtEnd.Z + cTrf.Z

                            ' ii restarts at 1 for this curve as well.
                            cStreamWriter.Write("Linea" & ii & "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtStart.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") + "|")
                            cStreamWriter.Write(FormatNumber(cPtEnd.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Next
                        ' Closing marker without '#', matching the other sampled cases.
                        cStreamWriter.WriteLine("End Stroked BSpline")

                    ' Types outside the listed cases write nothing but still consume a curve
                    ' number.
                    Case Else
                        'Non dovrebbero esistere altri casi.
                        Continue For
                End Select

            Next

            ' Reached only after every curve id has been processed without an exception.
            bFunRetVal = True
        Catch ex As Exception
            ' The dialog shows the full exception text and m_strExportINIFile and blocks until it
            ' is closed. Lines already written stay in the stream, so the output for this profile
            ' can be incomplete.
            MessageBox.Show("Error " & ex.ToString & vbCrLf & vbCrLf & "In ElriNia.ExportPart2DProfile" & vbCrLf & "Elaborating " & m_strExportINIFile, "Fabrikam Systems", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bFunRetVal = False
        End Try

        ' True means every curve was processed; False means an exception was caught and reported
        ' inside the Try.
        Return bFunRetVal
    End Function
End Class
