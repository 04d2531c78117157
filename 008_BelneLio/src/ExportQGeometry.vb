' Exports the geometry of a panel part to a text stream. The constructor stores the shape, its
' element, page and application. ExportCoversAndBorders then gets the part body, finds the top
' face, builds the element's transformation matrix (mirrored when the shape is mirrored), and
' hands off to the panel-specific writer. The helpers read edge points from the same body through
' its edge interface, transform them with the stored matrix, and write profile records whose
' fields are joined by SEP_CHAR. m_cIZBody and m_cMtrx must be set by ExportCoversAndBorders
' before any helper runs.
Imports interop.ValvaVik
Imports ICAOCommon

Partial Public Class ExportQGeometry

#Region "Generic part Variables"

    Private m_objICApp As Object
    Private m_objICPage As Object

    Private m_cIZBaseApp As IZBaseApp
    Private m_cIZBody As IZBody

    ''' <summary>
    ''' Id of the top face from GetIdOfTopFace; zero or less means no top face, and nothing is
    ''' exported.
    ''' </summary>
    Private m_lIDFace As Long
    ''' <summary>
    ''' Subtracted from every transformed edge point in GetMaxPointDist, so it must hold a vector
    ''' before that call.
    ''' </summary>
    Private m_cOriginPt As ICVector4d
    Private m_cMinPt As ICVector4d
    Private m_cMaxPt As ICVector4d
    ''' <summary>
    ''' Element transformation, mirrored when needed; applied to each edge point before distances
    ''' are measured.
    ''' </summary>
    Private m_cMtrx As ICMatrix4d

    'This is the object of the instance I'm going to elaborate.
    Private m_objTShapePart As Object
    Private m_cIZElement As IZElement
#End Region

#Region "Export routine related part"
    'This is the path of the current export file
    Private m_strExportINIFile As String
    Private m_dLarg As Double
    Private m_dLung As Double
    Private m_dSpess As Double
    Private m_iPrecision As Integer
    Private m_iNormalPrecision As Integer
    Private m_iStrokeFactorBSplines As Integer

    ''' <summary>
    ''' Set only by the constructor from its argument.
    ''' </summary>
    Private m_bExportAllData As Boolean

    ''' <summary>
    ''' Joins the keyword and value on each written line, e.g. "NProfili|2".
    ''' </summary>
    Private Const SEP_CHAR As String = "|"
    Private Const EXPORT_VERSION As String = "18.0"
    Private Const FLOATING_FEATURE_NAME As String = "_FloatingFeature"

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Leaves every field empty; the export methods need the fields that the other constructor
    ''' fills.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' objTShape is late-bound: its instanceshape must expose page and application. cIZElm must
    ''' also be usable as an IZPart for the export methods.
    ''' </summary>
    Public Sub New(ByVal objTShape As Object, ByVal cIZElm As IZElement, ByVal bExportAllData As Boolean)

        m_objTShapePart = objTShape
        m_cIZElement = cIZElm
        m_objICPage = objTShape.instanceshape.page
        m_objICApp = objTShape.instanceshape.application
        m_cIZBaseApp = cIZElm.Application
        m_bExportAllData = bExportAllData

        ' Default decimal places: 3 for general values and 0 for normals.
        m_iPrecision = 3
        m_iNormalPrecision = 0

    End Sub

#End Region

    'Export panels and CNCs
    Public Sub ExportCoversAndBorders(cStreamWriter As System.IO.StreamWriter, cOKEPanel As OKEPannello.Pannello)
        Dim objIZPart As IZPart
        Dim cFaceNormalVc As ZMathVector = Nothing
        Dim cFaceCenterPt As ZMathPoint = Nothing

        ' This conversion is outside the Try below, so a failure here is not caught in this
        ' method.
        objIZPart = m_cIZElement

        'Get the part body
        Try
            ' If the body cannot be read, the export ends quietly and nothing is written.
            m_cIZBody = objIZPart.GetBody(True)
        Catch enExc As Exception
            Exit Sub
        End Try

        'Find the Id of the panel top Face
        m_lIDFace = GetIdOfTopFace()

        If m_lIDFace > 0 Then
            Dim cBodyFace As IZBodyFace
            cBodyFace = m_cIZBody
            ' Center and normal come back through the out parameters; only the normal is used, for
            ' the debug trace.
            cBodyFace.GetFaceMidInfo(m_lIDFace, cFaceCenterPt, cFaceNormalVc)
            System.Diagnostics.Debug.Print("Normale Faccia Top : " & CStr(cFaceNormalVc.X) & "   " & CStr(cFaceNormalVc.Y) & "   " & CStr(cFaceNormalVc.Z))
            m_cMtrx = GetTransformationMatrix(m_cIZElement)
            Dim iMirrored As Integer
            ' A result above zero means the shape is mirrored, and that value tells
            ' mirrorTheMatrix how to mirror the matrix.
            iMirrored = isTShapeMirrored(m_objTShapePart)
            If iMirrored > 0 Then mirrorTheMatrix(m_cMtrx, iMirrored)

            ' Runs only after the body, face id and final matrix are set, because the writer
            ' depends on them.
            ExportPanelDataInformations(cOKEPanel, cStreamWriter)
        End If
    End Sub

    ''' <summary>
    ''' Overload for generic panels; it follows the same steps but uses the generic writer.
    ''' </summary>
    Public Sub ExportCoversAndBorders(cStreamWriter As System.IO.StreamWriter, cOKEPanel As OKEPannello.Generic)
        Dim objIZPart As IZPart
        Dim cFaceNormalVc As ZMathVector = Nothing
        Dim cFaceCenterPt As ZMathPoint = Nothing

        objIZPart = m_cIZElement

        'Get the part body
        Try
            m_cIZBody = objIZPart.GetBody(True)
        Catch enExc As Exception
            Exit Sub
        End Try

        'Find the Id of the panel top Face
        m_lIDFace = GetIdOfTopFace()

        If m_lIDFace > 0 Then
            Dim cBodyFace As IZBodyFace
            cBodyFace = m_cIZBody
            cBodyFace.GetFaceMidInfo(m_lIDFace, cFaceCenterPt, cFaceNormalVc)
            System.Diagnostics.Debug.Print("Normale Faccia Top : " & CStr(cFaceNormalVc.X) & "   " & CStr(cFaceNormalVc.Y) & "   " & CStr(cFaceNormalVc.Z))
            m_cMtrx = GetTransformationMatrix(m_cIZElement)
            Dim iMirrored As Integer
            iMirrored = isTShapeMirrored(m_objTShapePart)
            If iMirrored > 0 Then mirrorTheMatrix(m_cMtrx, iMirrored)

            ExportGenericPanelDataInformations(cOKEPanel, cStreamWriter)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when an active border with valid settings fails CheckBorder, or when the shape
    ''' is neither panel type. Otherwise it returns False, including when there are no borders.
    ''' </summary>
    Private Function VerifyCurrentBodyState() As Boolean
        VerifyCurrentBodyState = False
        If IsShapeAPanel(m_objTShapePart.instanceshape) Then
            Dim cOKEPanel As OKEPannello.Pannello

            cOKEPanel = New OKEPannello.Pannello(m_cIZElement, m_objTShapePart.instanceshape)
            cOKEPanel.GetCoverBordersInfo()
            If cOKEPanel.BordersCount > 0 Then
                ' The loop stops at Length - 2, so the last Borders entry is not checked; with
                ' Length 4, indexes 0 to 2 are checked.
                For i As Integer = 0 To cOKEPanel.Borders.Length - 2
                    Dim cBorder As OKEPannello.Border
                    cBorder = cOKEPanel.Borders(i)
                    ' VB And evaluates both operands, so IsActive is read even when the settings
                    ' are invalid.
                    If cBorder.AreSettingsValid And cBorder.IsActive Then
                        If Not cBorder.CheckBorder() Then
                            VerifyCurrentBodyState = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            If IsShapeAGenericPanel(m_objTShapePart.instanceshape) Then
                Dim cOKEPanel As OKEPannello.Generic

                cOKEPanel = New OKEPannello.Generic(m_cIZElement, m_objTShapePart.instanceshape)
                cOKEPanel.GetCoverBordersInfo()
                If cOKEPanel.BordersCount > 0 Then
                    For i As Integer = 0 To cOKEPanel.Borders.Length - 2
                        Dim cBorder As OKEPannello.Border
                        cBorder = cOKEPanel.Borders(i)
                        If cBorder.AreSettingsValid And cBorder.IsActive Then
                            If Not cBorder.CheckBorder() Then
                                VerifyCurrentBodyState = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            Else
                VerifyCurrentBodyState = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Measures each nonzero edge from its start point to its end point, after transforming both
    ''' and making them relative to m_cOriginPt. The longest pair is copied into cStart and cEnd,
    ''' which must already be objects. If every id is zero, both are left unchanged but the function
    ''' still returns True. On error it shows a message box and returns False.
    ''' </summary>
    Private Function GetMaxPointDist(ByVal oEdgesID As Object, ByRef cStart As ICVector4d, ByRef cEnd As ICVector4d) As Boolean

        Dim cTempEnd As New ICVector4d
        Dim cTempStart As New ICVector4d
        Dim cPtStart As ICVector4d
        Dim cPtEnd As ICVector4d

        Dim cIZBodyEdge As IZBodyEdge
        Dim dTempDist As Double = 0

        Try

            cIZBodyEdge = m_cIZBody

            Dim j As Integer
            For j = 0 To UBound(oEdgesID)
                Dim lIDEdge As Long
                lIDEdge = oEdgesID(j)
                ' Edges with id zero are skipped, because any nonzero id counts as True.
                If lIDEdge Then
                    cPtStart = getEdgePoint(lIDEdge, 0, 0)
                    cPtEnd = getEdgePoint(lIDEdge, 2, 0)
                    cPtStart = m_cMtrx.MultiplyByVector(cPtStart)
                    cPtEnd = m_cMtrx.MultiplyByVector(cPtEnd)
                    cPtStart.SubtractVector(m_cOriginPt)
                    cPtEnd.SubtractVector(m_cOriginPt)
                    Dim dDist As Double = GetPointDistance(cPtStart.X, cPtStart.Y, cPtStart.Z, cPtEnd.X, cPtEnd.Y, cPtEnd.Z)
                    ' Strictly greater, so among edges of equal length the first one found wins.
                    If dDist > dTempDist Then
                        dTempDist = dDist
                        cStart.SetPosition(cPtStart.X, cPtStart.Y, cPtStart.Z)
                        cEnd.SetPosition(cPtEnd.X, cPtEnd.Y, cPtEnd.Z)
                    End If
                End If
            Next


            GetMaxPointDist = True

        Catch ex As Exception
            MessageBox.Show("Error " & ex.ToString & vbCrLf & vbCrLf & "In ElriNia.GetMaxPointDist" & vbCrLf & "Elaborating " & m_strExportINIFile, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GetMaxPointDist = False
        End Try
    End Function

    'Export Face Edges
    Private Function ExportInnerFaceEdges(cStreamWriter As System.IO.StreamWriter, oEdgesID As Object) As Boolean
        Dim bResult As Boolean = False
        Try
            ' An empty array has UBound -1, so nothing is written and the result is still True.
            If UBound(oEdgesID) >= 0 Then
                cStreamWriter.WriteLine("NProfili" + SEP_CHAR + CStr(UBound(oEdgesID) + 1))
                Dim j As Integer
                For j = 0 To UBound(oEdgesID)
                    Dim lIDEdge() As Integer
                    lIDEdge = oEdgesID(j)
                    cStreamWriter.WriteLine("Profilo" + SEP_CHAR + CStr(j + 1))
                    cStreamWriter.WriteLine("NElementi" + SEP_CHAR + CStr(UBound(lIDEdge) + 1))
                    ExportFaceEdges(cStreamWriter, lIDEdge)
                Next
            End If
        Catch ex As Exception
            ' On an exception it returns False, and any lines already written stay in the stream.
            bResult = False
            Exit Function
        End Try
        bResult = True
        Return bResult
    End Function

    ''' <summary>
    ''' iPoint 0 reads the start, 1 the midpoint, and any other value the end. Coordinates are
    ''' multiplied by 1000, so 0.25 becomes 250. A nonzero dOffset then moves the point along the
    ''' edge vector, in the same scaled units.
    ''' </summary>
    Private Function getEdgePoint(ByVal lEdgeID As Long, ByVal iPoint As Integer, ByVal dOffset As Double) As ICVector4d

        Dim cStartPt As ZMathPoint = Nothing
        Dim cStarVector As ZMathVector = Nothing

        Dim cPoint As New ICVector4d
        Dim cVector As New ICVector4d

        Dim cIZBodyEdge As IZBodyEdge

        cIZBodyEdge = m_cIZBody

        If iPoint = 0 Then
            cIZBodyEdge.GetEdgeStartInfo(lEdgeID, cStartPt, cStarVector)
            cPoint.SetPosition(cStartPt.X * 1000, cStartPt.Y * 1000, cStartPt.Z * 1000)
            If dOffset = 0 Then
                getEdgePoint = cPoint
            Else
                cVector.SetPosition(cStarVector.X, cStarVector.Y, cStarVector.Z)
                cPoint.MoveAlongVector(cVector, dOffset)
                getEdgePoint = cPoint
            End If
        ElseIf iPoint = 1 Then
            cIZBodyEdge.GetEdgeMidInfo(lEdgeID, cStartPt, cStarVector)
            cPoint.SetPosition(cStartPt.X * 1000, cStartPt.Y * 1000, cStartPt.Z * 1000)
            If dOffset = 0 Then
                getEdgePoint = cPoint
            Else
                cVector.SetPosition(cStarVector.X, cStarVector.Y, cStarVector.Z)
                cPoint.MoveAlongVector(cVector, dOffset)
                getEdgePoint = cPoint
            End If
        Else
            cIZBodyEdge.GetEdgeEndInfo(lEdgeID, cStartPt, cStarVector)
            cPoint.SetPosition(cStartPt.X * 1000, cStartPt.Y * 1000, cStartPt.Z * 1000)
            If dOffset = 0 Then
                getEdgePoint = cPoint
            Else
                cVector.SetPosition(cStarVector.X, cStarVector.Y, cStarVector.Z)
                ' The offset is negated at the end point, so the point moves against the end
                ' vector instead of along it.
                cPoint.MoveAlongVector(cVector, -dOffset)
                getEdgePoint = cPoint
            End If
        End If


    End Function

End Class
