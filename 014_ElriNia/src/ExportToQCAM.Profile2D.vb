' Writes one 2D profile element to a pipe-delimited text stream for a CAM export: first a curve
' count, then an origin offset, then one record per curve. The element is resolved to its instance
' shape. Every curve point then passes through a fixed chain: the shape's sizebox-to-parent
' matrix, then ConvertPointToPartCoordinates, then the shared m_cMtrx, and finally the
' shape-position offset is added. Circles, arcs and lines are written from their exact data after
' a unit conversion, while ellipses, elliptical arcs, fillets and the spline-like types are
' stroked through EvaluateProfile into numbered chords. m_objICPage, m_objTShapePart, m_cOriginPt,
' m_cMtrx, m_iPrecision, m_iStrokeFactorBSplines and m_strExportINIFile are all read here, so they
' must be set before the call.
Option Strict Off
Option Explicit On

Imports interop.ValvaVik
Imports IxnoVio

Partial Public Class ExportToQCAM

	''' <summary>
	''' Returns True once every curve has been written, and False after any exception raised inside
	''' the Try, which is first shown in a message box. Lines already written stay in cStreamWriter,
	''' so a False result can leave a partial element in the output that the caller, who owns the
	''' writer, has to deal with.
	''' </summary>
	Private Function ExportPart2DProfile(ByVal cIZElement As IZElement, ByVal cStreamWriter As System.IO.StreamWriter) As Boolean

		Dim vecPtOrg As New ICAOCommon.ICVector4d
		Dim vecPtOrgPoint As New ICAOCommon.ICVector4d
		Dim mtrxMatrix As New ICAOCommon.ICMatrix4d

		' dX, dY and dZ first receive the shape position and are later reused for converted centre
		' and start coordinates; the reuse is harmless because vecPtOrgPoint has already been
		' built from them by then.
		Dim dX As Double, dY As Double, dZ As Double

		' Left untyped so that, with Option Strict Off, members such as instanceshape are resolved
		' at run time.
		Dim objTShape, objICShape

		'get the TShape instance of the IZElement
		objTShape = Utils.XformIZElementToTShape(m_objICPage, cIZElement)

		'get the ICObject (instance shape)
		objICShape = objTShape.instanceshape

		' The two calls above sit outside the Try, so a failure while resolving the shape
		' propagates to the caller instead of producing the message box and a False result.
		Try

			'set origin point vector in Part Coordinates
			vecPtOrg = m_cOriginPt

			' The sizebox-to-parent matrix is computed once here and applied first to every curve
			' point below, taking profile coordinates into the shape's space.
			Dim cICShape As New ICAOCommon.ICShape
			cICShape.Shape = objICShape
			mtrxMatrix = cICShape.SizeboxToParentTransform

			'get the shape position
			Utils.GetShapePosition(objICShape, dX, dY, dZ)

			'Set the point
			vecPtOrgPoint.SetPosition(dX, dY, dZ)

			'convert from shape coordinates to part coordinages
			vecPtOrgPoint = ConvertPointToPartCoordinates(vecPtOrgPoint, objICShape, m_objTShapePart.InstanceShape)

			'transform point to origin in Part Coordinates
			vecPtOrgPoint = m_cMtrx.MultiplyByVector(vecPtOrgPoint)

			' vecPtOrgPoint is the shape position in CAM space reduced by m_cOriginPt, and it is
			' added to every curve point at the end of its chain. For example, a shape position
			' mapped to (10, 0, 0) with an origin of (2, 0, 0) gives an offset of (8, 0, 0), so a
			' centre mapped to (1, 1, 0) is written as (9, 1, 0).
			vecPtOrgPoint.SubtractVector(vecPtOrg)

			Dim cUnits As New ICAOCommon.UnitUtils

			Dim cIZProfile As IZProfile
			' Implicit late-bound conversion; an element that does not implement IZProfile raises
			' an exception here, which the Catch turns into a False result.
			cIZProfile = cIZElement

			Dim arrCurveIds
			' Returned as a late-bound array, so the lowercase length below is resolved at run
			' time.
			arrCurveIds = cIZProfile.GetCurveIds()

			' The header counts every curve id, including a curve whose type has no Case below and
			' so writes no record; a profile with no curves produces only this line and the POrg
			' line.
			cStreamWriter.WriteLine("NElementi|" & arrCurveIds.length)

			cStreamWriter.Write("POrg|")
			' Every number is written with m_iPrecision decimals, a leading zero, no parentheses
			' for negatives and no digit grouping, so the only comma that can appear is a locale
			' decimal separator, which Replace turns into a point. For example, 12.5 with
			' precision 3 under a comma locale gives "12,500" and is written as "12.500"; -0.25
			' gives "-0.250".
			cStreamWriter.Write(FormatNumber(vecPtOrgPoint.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
			cStreamWriter.Write(FormatNumber(vecPtOrgPoint.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
			cStreamWriter.Write(FormatNumber(vecPtOrgPoint.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
			cStreamWriter.WriteLine()

			Dim u As New ICAOCommon.ICVector4d
			Dim v As New ICAOCommon.ICVector4d

			' Records are numbered i + 1 in the order GetCurveIds returns the ids, so the names
			' follow positions in that array, not the curve id values.
			For i As Integer = 0 To arrCurveIds.length - 1

				Dim currCurveId As Integer
				currCurveId = arrCurveIds(i)

				Select Case cIZProfile.GetCurveType(currCurveId)
					Case eZCurve2DType.Z_CURVE2D_CIRCLE
						'export center and radius data as circle
						Dim arrCenter
						' Cleared before the ByRef call so GetCircleData fills it; elements 0 and
						' 1 are then read as the 2D centre.
						arrCenter = Nothing
						Dim dRadius As Double
						cIZProfile.GetCircleData(currCurveId, arrCenter, dRadius)

						' Centre and radius pass through the same ConvertUnits call with these
						' unit constants as they stand. The radius never goes through a matrix, so
						' a transform that scales would move the centre but leave the radius as
						' converted here.
						dX = cUnits.ConvertUnits(m_objICPage, arrCenter(0), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)
						dY = cUnits.ConvertUnits(m_objICPage, arrCenter(1), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)

						Dim dRadiusDm As Double
						dRadiusDm = cUnits.ConvertUnits(m_objICPage, dRadius, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)

						Dim vecPtCenter As New ICAOCommon.ICVector4d
						' Profile data is planar, so Z starts at 0 and only the transforms below
						' can make it non-zero.
						vecPtCenter.SetPosition(dX, dY, 0)

						'Transform the point to shape coordinates
						vecPtCenter = mtrxMatrix.MultiplyByVector(vecPtCenter)

						'convert from shape coordinates to part coordinages
						vecPtCenter = ConvertPointToPartCoordinates(vecPtCenter, objICShape, m_objTShapePart.InstanceShape)

						'Transform the point to CAM coordinates
						vecPtCenter = m_cMtrx.MultiplyByVector(vecPtCenter)
						' The shape offset is added last, so the translation is applied in CAM
						' space after m_cMtrx rather than before it.
						vecPtCenter.X = vecPtCenter.X + vecPtOrgPoint.X
						vecPtCenter.Y = vecPtCenter.Y + vecPtOrgPoint.Y
						vecPtCenter.Z = vecPtCenter.Z + vecPtOrgPoint.Z

						' Record layout is Cerchio<n>|x|y|z|radius| with a trailing separator.
						cStreamWriter.Write("Cerchio" & i + 1 & "|")
						cStreamWriter.Write(FormatNumber(vecPtCenter.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtCenter.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtCenter.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(dRadiusDm, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.WriteLine()
					Case eZCurve2DType.Z_CURVE2D_ELLIPSE
						' An ellipse has no exact record; it is stroked into a block opened by a
						' BSpline<n> line and a #Start marker and closed by an End marker, with
						' one Linea line per chord.
						cStreamWriter.WriteLine("BSpline" & i + 1)
						cStreamWriter.WriteLine("#Start Stroked BSpline")
						Dim arrPoints As ICAOCommon.ICVector4d()
						' The sampled points get no ConvertUnits call here, unlike the exact
						' cases, and each keeps its own Z instead of starting at 0.
						arrPoints = EvaluateProfile(cIZProfile, currCurveId, m_iStrokeFactorBSplines)
						' N sampled points give N - 1 chords numbered Linea1 to Linea(N-1) within
						' each block; with fewer than two points the body never runs and the block
						' holds only its markers. Each interior point goes through the whole
						' transform chain twice, once as B and again as the next A.
						For j As Integer = 1 To arrPoints.Length - 1
							Dim vecPointA As New ICAOCommon.ICVector4d
							vecPointA.SetPosition(arrPoints(j - 1).X, arrPoints(j - 1).Y, arrPoints(j - 1).Z)

							'Transform the point to shape coordinates
							vecPointA = mtrxMatrix.MultiplyByVector(vecPointA)

							'convert from shape coordinates to part coordinages
							vecPointA = ConvertPointToPartCoordinates(vecPointA, objICShape, m_objTShapePart.InstanceShape)

							' m_cMtrx takes part coordinates into CAM coordinates; the order
							' matrix, part conversion, m_cMtrx, offset must stay the same as in
							' the exact cases or stroked and exact curves would no longer line up.
							vecPointA = m_cMtrx.MultiplyByVector(vecPointA)
							vecPointA.X = vecPointA.X + vecPtOrgPoint.X
							vecPointA.Y = vecPointA.Y + vecPtOrgPoint.Y
							vecPointA.Z = vecPointA.Z + vecPtOrgPoint.Z

							Dim vecPointB As New ICAOCommon.ICVector4d
							vecPointB.SetPosition(arrPoints(j).X, arrPoints(j).Y, arrPoints(j).Z)

							'Transform the point to shape coordinates
							vecPointB = mtrxMatrix.MultiplyByVector(vecPointB)

							'convert from shape coordinates to part coordinages
							vecPointB = ConvertPointToPartCoordinates(vecPointB, objICShape, m_objTShapePart.InstanceShape)

							vecPointB = m_cMtrx.MultiplyByVector(vecPointB)
							vecPointB.X = vecPointB.X + vecPtOrgPoint.X
							vecPointB.Y = vecPointB.Y + vecPtOrgPoint.Y
							vecPointB.Z = vecPointB.Z + vecPtOrgPoint.Z

							' Chord lines end without a trailing separator, unlike the exact
							' Cerchio, Arco and Linea records.
							cStreamWriter.Write("Linea" & j & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
							cStreamWriter.WriteLine()
						Next

						cStreamWriter.WriteLine("End Stroked BSpline")

					Case eZCurve2DType.Z_CURVE2D_ELLIPTICALARC
						' Elliptical arcs are stroked exactly like full ellipses and share the
						' BSpline block markers.
						cStreamWriter.WriteLine("BSpline" & i + 1)
						cStreamWriter.WriteLine("#Start Stroked BSpline")
						Dim arrPoints As ICAOCommon.ICVector4d()
						arrPoints = EvaluateProfile(cIZProfile, currCurveId, m_iStrokeFactorBSplines)
						For j As Integer = 1 To arrPoints.Length - 1
							Dim vecPointA As New ICAOCommon.ICVector4d
							vecPointA.SetPosition(arrPoints(j - 1).X, arrPoints(j - 1).Y, arrPoints(j - 1).Z)

							'Transform the point to shape coordinates
							vecPointA = mtrxMatrix.MultiplyByVector(vecPointA)

							'convert from shape coordinates to part coordinages
							vecPointA = ConvertPointToPartCoordinates(vecPointA, objICShape, m_objTShapePart.InstanceShape)

							vecPointA = m_cMtrx.MultiplyByVector(vecPointA)
							vecPointA.X = vecPointA.X + vecPtOrgPoint.X
							vecPointA.Y = vecPointA.Y + vecPtOrgPoint.Y
							vecPointA.Z = vecPointA.Z + vecPtOrgPoint.Z

							Dim vecPointB As New ICAOCommon.ICVector4d
							vecPointB.SetPosition(arrPoints(j).X, arrPoints(j).Y, arrPoints(j).Z)

							'Transform the point to shape coordinates
							vecPointB = mtrxMatrix.MultiplyByVector(vecPointB)

							'convert from shape coordinates to part coordinages
							vecPointB = ConvertPointToPartCoordinates(vecPointB, objICShape, m_objTShapePart.InstanceShape)

							vecPointB = m_cMtrx.MultiplyByVector(vecPointB)
							vecPointB.X = vecPointB.X + vecPtOrgPoint.X
							vecPointB.Y = vecPointB.Y + vecPtOrgPoint.Y
							vecPointB.Z = vecPointB.Z + vecPtOrgPoint.Z

							cStreamWriter.Write("Linea" & j & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
							cStreamWriter.WriteLine()
						Next

						cStreamWriter.WriteLine("End Stroked BSpline")

					Case eZCurve2DType.Z_CURVE2D_FILLET
						' Fillets use the same stroking and stroke factor but are wrapped in
						' Fillet<n> and Fillet markers, so a reader can tell them apart from
						' spline blocks.
						cStreamWriter.WriteLine("Fillet" & i + 1)
						cStreamWriter.WriteLine("#Start Stroked Fillet")
						Dim arrPoints As ICAOCommon.ICVector4d()
						arrPoints = EvaluateProfile(cIZProfile, currCurveId, m_iStrokeFactorBSplines)
						For j As Integer = 1 To arrPoints.Length - 1
							Dim vecPointA As New ICAOCommon.ICVector4d
							vecPointA.SetPosition(arrPoints(j - 1).X, arrPoints(j - 1).Y, arrPoints(j - 1).Z)

							'Transform the point to shape coordinates
							vecPointA = mtrxMatrix.MultiplyByVector(vecPointA)

							'convert from shape coordinates to part coordinages
							vecPointA = ConvertPointToPartCoordinates(vecPointA, objICShape, m_objTShapePart.InstanceShape)

							vecPointA = m_cMtrx.MultiplyByVector(vecPointA)
							vecPointA.X = vecPointA.X + vecPtOrgPoint.X
							vecPointA.Y = vecPointA.Y + vecPtOrgPoint.Y
							vecPointA.Z = vecPointA.Z + vecPtOrgPoint.Z

							Dim vecPointB As New ICAOCommon.ICVector4d
							vecPointB.SetPosition(arrPoints(j).X, arrPoints(j).Y, arrPoints(j).Z)

							'Transform the point to shape coordinates
							vecPointB = mtrxMatrix.MultiplyByVector(vecPointB)

							'convert from shape coordinates to part coordinages
							vecPointB = ConvertPointToPartCoordinates(vecPointB, objICShape, m_objTShapePart.InstanceShape)

							vecPointB = m_cMtrx.MultiplyByVector(vecPointB)
							vecPointB.X = vecPointB.X + vecPtOrgPoint.X
							vecPointB.Y = vecPointB.Y + vecPtOrgPoint.Y
							vecPointB.Z = vecPointB.Z + vecPtOrgPoint.Z

							cStreamWriter.Write("Linea" & j & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
							cStreamWriter.WriteLine()
						Next

						cStreamWriter.WriteLine("End Stroked Fillet")

					Case eZCurve2DType.Z_CURVE2D_ARC
						'export center, start angle, and arc angle data as arc
						Dim arrCenter
						arrCenter = Nothing
						Dim dRadius As Double, dStartAngle As Double, dArcAngle As Double
						' Start and arc angles are returned alongside the centre and radius and
						' are written as returned, with no unit conversion, while centre and
						' radius are converted as in the circle case.
						cIZProfile.GetArcData(currCurveId, arrCenter, dRadius, dStartAngle, dArcAngle)

						dX = cUnits.ConvertUnits(m_objICPage, arrCenter(0), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)
						dY = cUnits.ConvertUnits(m_objICPage, arrCenter(1), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)

						Dim dRadiusDm As Double
						dRadiusDm = cUnits.ConvertUnits(m_objICPage, dRadius, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)

						Dim vecPtCenter As New ICAOCommon.ICVector4d
						vecPtCenter.SetPosition(dX, dY, 0)

						'Transform the point to shape coordinates
						vecPtCenter = mtrxMatrix.MultiplyByVector(vecPtCenter)

						'convert from shape coordinates to part coordinages
						vecPtCenter = ConvertPointToPartCoordinates(vecPtCenter, objICShape, m_objTShapePart.InstanceShape)

						'Transform the point to CAM coordinates
						vecPtCenter = m_cMtrx.MultiplyByVector(vecPtCenter)
						vecPtCenter.X = vecPtCenter.X + vecPtOrgPoint.X
						vecPtCenter.Y = vecPtCenter.Y + vecPtOrgPoint.Y
						vecPtCenter.Z = vecPtCenter.Z + vecPtOrgPoint.Z

						' Record layout is Arco<n>|x|y|z|radius|start|arc| with a trailing
						' separator; the angles are not passed through the matrices, so no
						' rotation in them reaches these two values.
						cStreamWriter.Write("Arco" & i + 1 & "|")
						cStreamWriter.Write(FormatNumber(vecPtCenter.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtCenter.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtCenter.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(dRadiusDm, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(dStartAngle, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(dArcAngle, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.WriteLine()
					Case eZCurve2DType.Z_CURVE2D_LINE
						'export start and end point data as line
						Dim arrPtStart, arrPtEnd
						arrPtStart = Nothing
						arrPtEnd = Nothing
						' Start and end come back as separate arrays, and each endpoint goes
						' through the conversion and transform chain on its own.
						cIZProfile.GetLineData(currCurveId, arrPtStart, arrPtEnd)

						dX = cUnits.ConvertUnits(m_objICPage, arrPtStart(0), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)
						dY = cUnits.ConvertUnits(m_objICPage, arrPtStart(1), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)
						Dim dEndX As Double, dEndY As Double

						dEndX = cUnits.ConvertUnits(m_objICPage, arrPtEnd(0), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)
						dEndY = cUnits.ConvertUnits(m_objICPage, arrPtEnd(1), ICAOCommon.UnitUtils.ICUnit.ICUnitLinearMillimetres, ICAOCommon.UnitUtils.ICUnit.ICUnitLinearDecimetres)

						Dim vecPtStart As New ICAOCommon.ICVector4d
						vecPtStart.SetPosition(dX, dY, 0)

						'Transform the point to shape coordinates
						vecPtStart = mtrxMatrix.MultiplyByVector(vecPtStart)

						'convert from shape coordinates to part coordinages
						vecPtStart = ConvertPointToPartCoordinates(vecPtStart, objICShape, m_objTShapePart.InstanceShape)

						'Transform the point to CAM coordinates
						vecPtStart = m_cMtrx.MultiplyByVector(vecPtStart)
						vecPtStart.X = vecPtStart.X + vecPtOrgPoint.X
						vecPtStart.Y = vecPtStart.Y + vecPtOrgPoint.Y
						vecPtStart.Z = vecPtStart.Z + vecPtOrgPoint.Z

						Dim vecPtEnd As New ICAOCommon.ICVector4d
						vecPtEnd.SetPosition(dEndX, dEndY, 0)

						'Transform the point to shape coordinates
						vecPtEnd = mtrxMatrix.MultiplyByVector(vecPtEnd)

						'convert from shape coordinates to part coordinages
						vecPtEnd = ConvertPointToPartCoordinates(vecPtEnd, objICShape, m_objTShapePart.InstanceShape)

						'Transform the point to CAM coordinates
						vecPtEnd = m_cMtrx.MultiplyByVector(vecPtEnd)
						vecPtEnd.X = vecPtEnd.X + vecPtOrgPoint.X
						vecPtEnd.Y = vecPtEnd.Y + vecPtOrgPoint.Y
						vecPtEnd.Z = vecPtEnd.Z + vecPtOrgPoint.Z

						' Exact lines share the Linea prefix with stroked chords but appear
						' outside any Start/End block, are numbered by curve index i + 1 and end
						' with a separator.
						cStreamWriter.Write("Linea" & i + 1 & "|")
						cStreamWriter.Write(FormatNumber(vecPtStart.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtStart.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtStart.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtEnd.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtEnd.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.Write(FormatNumber(vecPtEnd.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
						cStreamWriter.WriteLine()
					' These types, including Z_CURVE2D_NOT_SUPPORTED, are stroked like the
					' ellipse; any enum value named in no Case falls through the Select and writes
					' nothing, although it is still counted in NElementi.
					Case eZCurve2DType.Z_CURVE2D_NOT_SUPPORTED, eZCurve2DType.Z_CURVE2D_INTERPOLATION_SPLINE, _
						 eZCurve2DType.Z_CURVE2D_BSPLINE, eZCurve2DType.Z_CURVE2D_BEZIER, eZCurve2DType.Z_CURVE2D_POLYLINE
						cStreamWriter.WriteLine("BSpline" & i + 1)
						cStreamWriter.WriteLine("#Start Stroked BSpline")
						Dim arrPoints() As ICAOCommon.ICVector4d
						arrPoints = EvaluateProfile(cIZProfile, currCurveId, m_iStrokeFactorBSplines)
						For j As Integer = 1 To arrPoints.Length - 1
							Dim vecPointA As New ICAOCommon.ICVector4d
							vecPointA.SetPosition(arrPoints(j - 1).X, arrPoints(j - 1).Y, arrPoints(j - 1).Z)

							'Transform the point to shape coordinates
							vecPointA = mtrxMatrix.MultiplyByVector(vecPointA)

							'convert from shape coordinates to part coordinages
							vecPointA = ConvertPointToPartCoordinates(vecPointA, objICShape, m_objTShapePart.InstanceShape)

							vecPointA = m_cMtrx.MultiplyByVector(vecPointA)
							vecPointA.X = vecPointA.X + vecPtOrgPoint.X
							vecPointA.Y = vecPointA.Y + vecPtOrgPoint.Y
							vecPointA.Z = vecPointA.Z + vecPtOrgPoint.Z

							Dim vecPointB As New ICAOCommon.ICVector4d
							vecPointB.SetPosition(arrPoints(j).X, arrPoints(j).Y, arrPoints(j).Z)

							'Transform the point to shape coordinates
							vecPointB = mtrxMatrix.MultiplyByVector(vecPointB)

							'convert from shape coordinates to part coordinages
							vecPointB = ConvertPointToPartCoordinates(vecPointB, objICShape, m_objTShapePart.InstanceShape)

							vecPointB = m_cMtrx.MultiplyByVector(vecPointB)
							vecPointB.X = vecPointB.X + vecPtOrgPoint.X
							vecPointB.Y = vecPointB.Y + vecPtOrgPoint.Y
							vecPointB.Z = vecPointB.Z + vecPtOrgPoint.Z

							cStreamWriter.Write("Linea" & j & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointA.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
							cStreamWriter.Write(FormatNumber(vecPointB.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", "."))
							cStreamWriter.WriteLine()
						Next

						cStreamWriter.WriteLine("End Stroked BSpline")
				End Select

			Next

			Return True

		Catch ex As Exception
			' The message carries the full exception text and the export INI file name, after
			' which the function returns False instead of rethrowing.
			MessageBox.Show("Error " & ex.ToString & vbCrLf & vbCrLf & "In ElriNia.ExportPart2DProfile" & vbCrLf & "Elaborating " & m_strExportINIFile, _
			"Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End Try

	End Function

End Class
