' Writes the edges of a face to a pipe-separated text stream, one record per output line, and also
' holds a daily log helper and a window-handle wrapper. ExportFaceEdges walks an array of edge IDs
' and asks the body for each edge's curve type. It sends every point through m_cMtrx and then
' shifts it by m_cOriginPt before formatting. Lines, arcs and circles are written from up to three
' sampled points. Ellipses, elliptical arcs and every other curve type are sampled by EvaluateEdge
' and written as a run of straight segments between stroke markers. The body, matrix, origin, page
' and the two integer settings are read here but never assigned, so they must be set before an
' export starts.
Imports System.Runtime.InteropServices
Imports ICAOCommon.UnitUtils
Imports Infragistics.Win.UltraWinTree
Imports System.IO
Imports interop.ValvaVik
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Public Class ExportToQCAM
    'sequenza INI di figure(face) nelle PPF del taglio
    Private m_strExportINIFile As String

    ''' <summary>
    ''' Passed as the page argument to every inch-to-millimetre conversion in EvaluateEdge and
    ''' EvaluateProfile.
    ''' </summary>
    Private m_objICPage As Object
    ''' <summary>
    ''' Body whose edges are exported; ExportFaceEdges casts it to IZBodyEdge, so the object must
    ''' support that interface.
    ''' </summary>
    Private m_cIZBody As IZBody
    ''' <summary>
    ''' Subtracted from each point after the matrix transform, so exported coordinates are relative
    ''' to this point in the transformed frame.
    ''' </summary>
    Private m_cOriginPt As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Transform applied to every exported point before the origin shift.
    ''' </summary>
    Private m_cMtrx As ICAOCommon.ICMatrix4d

    'numero cifre dopo la virgola da utilizzare
    Private m_iPrecision As Integer
    'qualità della linearizzazione dei bsplines
    Private m_iStrokeFactorBSplines As Integer
   
    '======================================================================
    'Esportazione delle edges di una face
    '
    'Parametri
    '   cStreamWriter()     : puntatore al file ouput
    '   oEdgesID            : array con i Token delle edge da esportare
    '
    'Ritorno                : True/False
    '
    'Note
    '   Lunghezze dell'EDGE in millimetri arrotondate a
    '   m_iPrecision
    '======================================================================
    Private Function ExportFaceEdges(ByVal cStreamWriter As StreamWriter, _
                                     ByVal oEdgesID As Object) As Boolean

        Dim vsP1 As New ICAOCommon.ICVector4d
        Dim vsP2 As ICAOCommon.ICVector4d
        Dim vsP3 As ICAOCommon.ICVector4d

        Try

            ' Same body seen through its edge interface; its default indexed member, called below
            ' with an edge ID, yields that edge's curve type.
            Dim cIZBodyEdge As IZBodyEdge = CType(m_cIZBody, IZBodyEdge)

            Dim lPrec As Integer = m_iPrecision

            Dim i As Integer

            Dim lIDEdge As Long
            ' oEdgesID is late-bound and UBound gives its last index, so an empty array skips the
            ' loop and the function returns True with nothing written. The record number is i + 1,
            ' the 1-based position in this array.
            For i = 0 To UBound(oEdgesID)
                lIDEdge = CLng(oEdgesID(i))

                ' A zero ID produces no output, but i still advances, so the next record number
                ' leaves a gap.
                If lIDEdge <> 0 Then
                    ' The curve type is queried again in each ElseIf; the order of the tests picks
                    ' the record kind, and any type not listed falls through to the final stroking
                    ' branch.
                    If cIZBodyEdge(lIDEdge) = eZCurve3DType.Z_CURVE3D_LINE Then
                        'Tipo linea
                        'Start point
                        vsP1 = getEdgePoint(lIDEdge, 0, 0.0)
                        'End point
                        vsP2 = getEdgePoint(lIDEdge, 2, 0.0)
                        ' The matrix is applied first and the origin subtracted afterwards, so
                        ' m_cOriginPt is taken in the transformed frame; swapping the two steps
                        ' would change every coordinate.
                        vsP1 = m_cMtrx.MultiplyByVector(vsP1)
                        vsP2 = m_cMtrx.MultiplyByVector(vsP2)
                        vsP1.SubtractVector(m_cOriginPt)
                        vsP2.SubtractVector(m_cOriginPt)

                        ' Debug.Print writes only to attached debug listeners and is dropped in
                        ' release builds; none of this reaches the export file.
                        Debug.Print("Start   " & vbTab & vsP1.X & vbTab & vsP1.Y & vbTab & vsP1.Z)
                        Debug.Print("End     " & vsP2.X & vbTab & vsP2.Y & vbTab & vsP2.Z)
                        Debug.Print("")

                        ' Record layout is Linea<n>|x1|y1|z1|x2|y2|z2. FormatNumber keeps lPrec
                        ' decimals, a leading zero and no digit grouping. Replacing the comma with
                        ' a dot makes the decimal separator a dot under any culture, and this
                        ' works only because grouping is off. With lPrec 3, 0.5 is written as
                        ' 0.500 under both comma and dot cultures.
                        cStreamWriter.Write("Linea" & i + 1 & "|")
                        cStreamWriter.Write(FormatNumber(vsP1.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(vsP1.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(vsP1.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(vsP2.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(vsP2.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                        cStreamWriter.Write(FormatNumber(vsP2.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                        cStreamWriter.WriteLine()

                    ElseIf cIZBodyEdge(lIDEdge) = eZCurve3DType.Z_CURVE3D_ARC _
                        Or cIZBodyEdge(lIDEdge) = eZCurve3DType.Z_CURVE3D_FILLET _
                        Or cIZBodyEdge(lIDEdge) = eZCurve3DType.Z_CURVE3D_CIRCLE Then
                        'Se è cerchio o arco...

                        vsP1 = getEdgePoint(lIDEdge, 0, 0.0)

                        ' Indices 0 and 2 give the start and end, as in the line branch. Index 1
                        ' gives a third point, P3, which the curvature and the circle radius use
                        ' below.
                        vsP2 = getEdgePoint(lIDEdge, 2, 0.0)
                        vsP3 = getEdgePoint(lIDEdge, 1, 0.0)
                        vsP1 = m_cMtrx.MultiplyByVector(vsP1)
                        vsP2 = m_cMtrx.MultiplyByVector(vsP2)
                        vsP3 = m_cMtrx.MultiplyByVector(vsP3)
                        vsP1.SubtractVector(m_cOriginPt)
                        vsP2.SubtractVector(m_cOriginPt)
                        vsP3.SubtractVector(m_cOriginPt)

                        Dim dblDistance As Double
                        ' Chord length from start to end. Exactly zero means the curve closes on
                        ' itself and selects the circle record.
                        dblDistance = GetPointDistance(vsP1.X, vsP1.Y, vsP1.Z, vsP2.X, vsP2.Y, vsP2.Z)

                        Dim dblCurvature As Double

                        'Se lunghezza è 0, allora è un cerchio...
                        If dblDistance <> 0.0# Then

                            Dim dblH As Double
                            Dim dblP1P2 As Double

                            dblP1P2 = GetPointDistance(vsP1.X, vsP1.Y, vsP1.Z, vsP3.X, vsP3.Y, vsP3.Z)
                            ' dblDistance / 2 * dblDistance / 2 evaluates left to right to d²/4,
                            ' so dblH = sqrt(|P1P3|² − (d/2)²). When P3 is equidistant from both
                            ' ends, this is its height above the chord midpoint. Example:
                            ' P1=(0,0,0), P2=(10,0,0), P3=(5,5,0) gives d=10, |P1P3|=√50 and
                            ' dblH=5.
                            dblH = Math.Sqrt(dblP1P2 * dblP1P2 - dblDistance / 2 * dblDistance / 2)

                            ' Height divided by chord, so the semicircle example above gives 0.5.
                            ' dblH is a square root and never negative, so the value does not say
                            ' which side of the chord the arc bulges.
                            dblCurvature = dblH / dblDistance

                            ' Record layout is Arco<n>|start xyz|end xyz|curvature|P3 xyz, ten
                            ' fields after the name.
                            cStreamWriter.Write("Arco" & i + 1 & "|")

                            cStreamWriter.Write(FormatNumber(vsP1.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(dblCurvature, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP3.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP3.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP3.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Else

                            Dim dblRadius As Double = 0
                            dblCurvature = 1
                            ' With no chord, P3 is treated as the point opposite the start, so the
                            ' radius is half of |P1P3|. For example, P1=(0,0,0) and P3=(10,0,0)
                            ' give radius 5.
                            dblRadius = GetPointDistance(vsP1.X, vsP1.Y, vsP1.Z, vsP3.X, vsP3.Y, vsP3.Z) / 2

                            ' Record layout is Cerchio<n>|centre x|centre y|centre z|radius. Each
                            ' centre component is a midpoint of two sampled coordinates, so with
                            ' the example above the centre x is 5.
                            cStreamWriter.Write("Cerchio" & i + 1 & "|")
                            cStreamWriter.Write(FormatNumber((vsP1.X + vsP3.X) / 2, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber((vsP2.Y + vsP3.Y) / 2, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber((vsP1.Z + vsP3.Z) / 2, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(dblRadius, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        End If

                    ElseIf cIZBodyEdge(lIDEdge) = eZCurve3DType.Z_CURVE3D_ELLIPSE Then
                        'Se è un ellisse...
                        cStreamWriter.WriteLine("BSpline" & i + 1)
                        ' A name line, this start marker, one Linea record per stroked segment,
                        ' then the end marker. Only the start marker carries a leading #, and both
                        ' are written exactly as shown.
                        cStreamWriter.WriteLine("#Start Stroked BSpline")

                        ' EvaluateEdge returns m_iStrokeFactorBSplines + 1 points, or Nothing if
                        ' evaluation failed.
                        Dim vsP() As ICAOCommon.ICVector4d = EvaluateEdge(cIZBodyEdge, lIDEdge, m_iStrokeFactorBSplines)

                        Dim lCount As Integer

                        ' Each pass joins point lCount − 1 to point lCount, so N+1 points give N
                        ' segments, numbered from Linea1 within this curve alone. A Nothing result
                        ' turns the range into 1 To 0, and only the two markers are written.
                        For lCount = 1 To If(vsP Is Nothing, 0, vsP.Length - 1)
                            vsP1 = m_cMtrx.MultiplyByVector(vsP(lCount - 1))
                            vsP2 = m_cMtrx.MultiplyByVector(vsP(lCount))

                            vsP1.SubtractVector(m_cOriginPt)
                            vsP2.SubtractVector(m_cOriginPt)

                            cStreamWriter.Write("Linea" & lCount & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Next lCount

                        cStreamWriter.WriteLine("End Stroked BSpline")
                    ElseIf cIZBodyEdge(lIDEdge) = eZCurve3DType.Z_CURVE3D_ELLIPTICALARC Then
                        'Se è un ELLIPTICALline...
                        cStreamWriter.WriteLine("BSpline" & i + 1)
                        cStreamWriter.WriteLine("#Start Stroked BSpline")

                        Dim vsP() As ICAOCommon.ICVector4d = _
                                EvaluateEdge(cIZBodyEdge, lIDEdge, m_iStrokeFactorBSplines)

                        Dim lCount As Integer

                        ' Same segment loop as the ellipse branch, with the same numbering restart
                        ' and the same empty range on Nothing.
                        For lCount = 1 To If(vsP Is Nothing, 0, vsP.Length - 1)
                            vsP1 = m_cMtrx.MultiplyByVector(vsP(lCount - 1))
                            vsP2 = m_cMtrx.MultiplyByVector(vsP(lCount))

                            vsP1.SubtractVector(m_cOriginPt)
                            vsP2.SubtractVector(m_cOriginPt)

                            cStreamWriter.Write("Linea" & lCount & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP1.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                            cStreamWriter.Write(FormatNumber(vsP2.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                            cStreamWriter.WriteLine()
                        Next lCount

                        cStreamWriter.WriteLine("End Stroked BSpline")
                    Else
                        'Esporta bspline...
                        cStreamWriter.WriteLine("Bspline" & i + 1)
                        ' This header is written as Bspline with a lowercase s, unlike the ellipse
                        ' branches; readers of the output see that exact text.
                        cStreamWriter.WriteLine("#Start Stroked BSpline")

                        'Qcam e' il tipo di mandrino utilizzato per la configurazione
                        'NON abbiamo BSPLINES 
                        'Trattare i bsplines come un insieme di punti precalcolati

                        'Valuta la funzione Bspline e restituisce le coordinate
                        'del punto di stroking
                        Dim vsP() As ICAOCommon.ICVector4d = _
                                EvaluateEdge(cIZBodyEdge, lIDEdge, m_iStrokeFactorBSplines)

                        Dim lCount As Integer

                        ' Same stroking as above, but with an explicit Nothing check instead of an
                        ' empty range.
                        If (vsP IsNot Nothing) Then
                            For lCount = 1 To vsP.Length - 1
                                vsP1 = m_cMtrx.MultiplyByVector(vsP(lCount - 1))
                                vsP2 = m_cMtrx.MultiplyByVector(vsP(lCount))
                                vsP1.SubtractVector(m_cOriginPt)
                                vsP2.SubtractVector(m_cOriginPt)

                                cStreamWriter.Write("Linea" & lCount & "|")
                                cStreamWriter.Write(FormatNumber(vsP1.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(vsP1.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(vsP1.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(vsP2.X, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(vsP2.Y, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                                cStreamWriter.Write(FormatNumber(vsP2.Z, lPrec, TriState.True, TriState.False, TriState.False).Replace(",", "."))
                                cStreamWriter.WriteLine()
                            Next lCount
                        End If
                        ' The end marker is written even when no points came back, so start and
                        ' end markers always pair up.
                        cStreamWriter.WriteLine("End Stroked BSpline")

                    End If
                End If
            Next i

            ' Reached only when every edge in the array was written without an exception.
            Return True
        Catch ex As Exception
            ' Any exception stops the remaining edges, shows a modal error naming the INI sequence
            ' file being processed, and returns False. Records already written for earlier edges
            ' stay in the stream.
            MessageBox.Show("Error " & ex.ToString & vbNewLine & vbNewLine & _
                            "In ElriNia.ExportFaceEdges" & vbNewLine & _
                            "Elaborating " & m_strExportINIFile, "Jalsario Engineering", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    '===============================================================================================
    'DESCRIPTION    : Evaluate a given edge of a given body returning the array of all its points
    '                 calculated with the given stroke divisor
    'PARAMETERS     : 
    '                 cIZBodyEdge = the pointer to IZBodyEdge object 
    '                 lIDEdge = the ID Edge
    '                 iStrokeDivisor = the dividing factor for the stroke step
    'RETURNS        : The array of the points calculated on the given edge or Nothing
    '===============================================================================================
    Private Function EvaluateEdge(ByVal cIZBodyEdge As IZBodyEdge, ByVal lIDEdge As Integer, ByVal iStrokeDivisor As Integer) As ICAOCommon.ICVector4d()

        Dim dblXCoord As Double
        Dim dblYCoord As Double
        Dim dblZCoord As Double
        Dim dblStartParam As Double
        Dim dblMaxParam As Double
        Dim cIZEdgeCurve As IZEdgeCurve
        Dim cIZMathPoint As IZMathPoint
        Dim cIZMathVector As IZMathVector
        Dim cIZMathPoint2 As IZMathPoint
        Dim cIZMathVector2 As IZMathVector
        Dim vsCoordinates() As ICAOCommon.ICVector4d = Nothing
        Dim cUnitsUtils As New ICAOCommon.UnitUtils

        ' Any failure in the calls below is swallowed. Execution then leaves without reaching
        ' Return, so the function yields Nothing, which ExportFaceEdges treats as an empty stroke
        ' section.
        Try
            'Obtain poiner to specified edge
            cIZEdgeCurve = CType(cIZBodyEdge.GetEdge(lIDEdge), IZEdgeCurve)

            'Obtain the parameter range for the edge
            cIZEdgeCurve.GetParameterRange(dblStartParam, dblMaxParam)

            'Set the values for point, vector, and vector objects
            cIZMathPoint = Nothing
            cIZMathPoint2 = Nothing
            cIZMathVector = Nothing
            cIZMathVector2 = Nothing

            'Creates array to contain all the points
            ReDim vsCoordinates(iStrokeDivisor)

            Dim lCurvePts As Integer
            Dim dblParamIncrement As Double
            ' Uniform step over the edge's own parameter range. With a range of 0 to 2 and a
            ' divisor of 4, the step is 0.5 and the samples are 0, 0.5, 1, 1.5 and 2, five points
            ' filling indices 0 to 4.
            dblParamIncrement = (dblMaxParam - dblStartParam) / iStrokeDivisor

            ' Inclusive loop, so both ends of the range are sampled and the array sized by ReDim
            ' is filled exactly.
            For lCurvePts = 0 To iStrokeDivisor

                'Evaluate the edge at the given parameter
                cIZEdgeCurve.Evaluate(dblStartParam, _
                                        cIZMathPoint, _
                                        cIZMathVector, _
                                        cIZMathVector2)

                'Obtain coordinates for this point on the edge
                dblXCoord = cUnitsUtils.ConvertUnits(m_objICPage, cIZMathPoint.X, ICAOCommon.UnitUtils.ICUnit.eUNInch, ICAOCommon.UnitUtils.ICUnit.eUNMillimeter)
                ' Like X, the Y and Z values are converted from inches to millimetres through
                ' m_objICPage. Z is kept here, whereas EvaluateProfile forces it to zero.
                dblYCoord = cUnitsUtils.ConvertUnits(m_objICPage, cIZMathPoint.Y, ICAOCommon.UnitUtils.ICUnit.eUNInch, ICAOCommon.UnitUtils.ICUnit.eUNMillimeter)
                dblZCoord = cUnitsUtils.ConvertUnits(m_objICPage, cIZMathPoint.Z, ICAOCommon.UnitUtils.ICUnit.eUNInch, ICAOCommon.UnitUtils.ICUnit.eUNMillimeter)

                'Increment the parameter for the next pass thru the loop
                dblStartParam = dblStartParam + dblParamIncrement

                ' The parameter has already advanced, but the stored point is the one evaluated
                ' above. Each slot gets its own new vector, which the caller later multiplies by
                ' the matrix.
                vsCoordinates(lCurvePts) = New ICAOCommon.ICVector4d
                vsCoordinates(lCurvePts).SetPosition(dblXCoord, dblYCoord, dblZCoord)
            Next

            Return vsCoordinates
        Catch ex As Exception
        End Try

    End Function

    '===============================================================================================
    'DESCRIPTION    : Evaluate a given profile of a given figure returning the array of all its points
    '                 calculated with the given stroke divisor
    'PARAMETERS     : 
    '                 cIZProfile = the pointer to IZProfile object 
    '                 lIDCurve = the curve ID
    '                 iStrokeDivisor = the dividing factor for the stroke step
    'RETURNS        : The array of the points calculated on the given figure
    '===============================================================================================
    Private Function EvaluateProfile(ByVal cIZProfile As IZProfile, ByVal lIDCurve As Integer, ByVal iStrokeDivisor As Integer) As ICAOCommon.ICVector4d()

        Dim dblXCoord As Double
        Dim dblYCoord As Double
        Dim dblZCoord As Double

        ' Late-bound outputs filled by EvaluateCurve; vCoord is indexed below as an array, with X
        ' at 0 and Y at 1.
        Dim vCoord As Object = Nothing
        Dim vVectors As Object = Nothing

        Dim cUnitsUtils As New ICAOCommon.UnitUtils

        ' The extra point holds the curve's end, with a step of 1/divisor: a divisor of 4 samples
        ' 0, 0.25, 0.5, 0.75 and 1.
        iStrokeDivisor = iStrokeDivisor + 1

        'Creates array to contain all the points
        Dim vsCoordinates(iStrokeDivisor - 1) As ICAOCommon.ICVector4d

        Dim lCurvePts As Integer
        Dim dblParam As Double
        Dim dblParamIncrement As Double

        'Divide each piece of the line
        dblParamIncrement = 1 / (iStrokeDivisor - 1)
        ' The parameter runs over a fixed 0 to 1 instead of a range read from the curve. There is
        ' no Try, so a failing EvaluateCurve or conversion raises to the caller.
        dblParam = 0

        For lCurvePts = 0 To iStrokeDivisor - 1

            'Evaluate the edge at the given parameter
            cIZProfile.EvaluateCurve(lIDCurve, _
                                      dblParam, _
                                      vCoord, _
                                      vVectors)

            'Obtain coordinates for this point on the edge
            dblXCoord = cUnitsUtils.ConvertUnits(m_objICPage, CDbl(vCoord(0)), ICAOCommon.UnitUtils.ICUnit.eUNInch, ICAOCommon.UnitUtils.ICUnit.eUNMillimeter)
            dblYCoord = cUnitsUtils.ConvertUnits(m_objICPage, CDbl(vCoord(1)), ICAOCommon.UnitUtils.ICUnit.eUNInch, ICAOCommon.UnitUtils.ICUnit.eUNMillimeter)
            ' Profile points are planar: only X and Y are converted to millimetres, and Z is
            ' always 0.
            dblZCoord = 0.0#

            'Increment the parameter for the next pass thru the loop
            dblParam = dblParam + dblParamIncrement

            vsCoordinates(lCurvePts) = New ICAOCommon.ICVector4d
            vsCoordinates(lCurvePts).SetPosition(dblXCoord, dblYCoord, dblZCoord)
        Next

        cUnitsUtils = Nothing

        Return vsCoordinates

    End Function

    '======================================================================
    'Write report messages
    'INPUT:
    '   strMessage
    'RETURN:
    'NOTES
    '
    '======================================================================
    Private Sub AddMessageToReport(ByVal strMessage As String)

        ' The file-name suffix is the day, a dash, then month and year run together, all taken
        ' from Now. Messages written on the same calendar day therefore share one file in the temp
        ' folder.
        Dim strDate As String = Now.Day & "-" & Now.Month & Now.Year
        Dim strLogfile As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\ElriNiaToCAM" & strDate & ".log"

        ' Creates the file empty and closes it at once, so no handle is still open when AppendText
        ' reopens the file.
        If (Not File.Exists(strLogfile)) Then
            Dim fileLogfile As FileStream = File.Create(strLogfile)
            fileLogfile.Close()
        End If

        ' The file is opened, appended to and closed on every call, so each message reaches disk
        ' right away. Writing vbNewLine through WriteLine leaves a blank line after each entry.
        Dim writer As TextWriter = File.AppendText(strLogfile)
        writer.WriteLine(strMessage & vbNewLine)
        writer.Close()
    End Sub
End Class

'Classe che implementa la IWin32Window utilizzata per N dialogs modali
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' Raw window handle, stored as given and returned unchanged by Handle; the wrapper neither
    ''' checks nor releases it.
    ''' </summary>
    Private _hwnd As System.IntPtr

    ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return Me._hwnd
        End Get

    End Property

    ''' <summary>
    ''' Turns a native host window handle into an IWin32Window, so it can be passed as the owner to
    ''' ShowDialog or MessageBox.Show.
    ''' </summary>
    Public Sub New(ByVal Handle As System.IntPtr)
        Me._hwnd = Handle
    End Sub
End Class
