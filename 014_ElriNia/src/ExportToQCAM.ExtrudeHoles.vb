' Writes one extruded feature of a shape to the export text stream as pipe-separated records keyed
' by a running counter. Shapes with the floating-feature name are skipped; every other shape is
' added to m_objHIShapeSupp, and the caller's ByRef counter is incremented to number its
' TipoForo_, ProfForo_ and Foro_ lines. The shape normal and the profile normal are mapped through
' the shared matrix m_cMtrx, the profile normal first through the shape's sizebox-to-parent
' transform. Then either a cylinder record, centred relative to m_cOriginPt, or a general record
' is written, and the general record's profile is written by ExportProfile.
Option Strict Off
Option Explicit On

Imports ICAOCommon
Imports interop.ValvaVik
Imports ElriNia.FeatureCollection
Imports GARDENIAPannello
Imports SollaTra
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Jalsario.Taranto
Imports CydeZo

Partial Public Class ExportToQCAM

#Region "Private Declarations"

    '
#End Region

#Region "Private Functions"

    'Export Extrusion
    Private Function ExportExtrudeHShape(ByVal objIShape As Object, ByVal cStreamWriter As StreamWriter, ByRef iCount As Integer) As Boolean
        ' Returns True only when the records were written; False for the floating feature or on
        ' any exception.
        ExportExtrudeHShape = False
        Dim cPt4d As ICVector4d
        Dim dDBorderX As Double, dDBorderY As Double, dDBorderZ As Double
        Dim dDThickness As Double
        Dim dDHeight As Double
        Dim iVarNum As Integer
        Dim strName As String
        Dim objIVar As Object
        Dim bAsText As Boolean = False
        'aggiungo controllo per identificare se la feature è di tipo testo

        If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            Dim objTempVars As Object = objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' A first variable named "Text3D" marks a text feature, which later changes the
            ' TipoForo code and rotates the snapping normal.
            If objTempVars.Variable(EyeVariableComponentVariables.triName, 1).value = "Text3D" Then

                bAsText = True
            End If

        End If

        'controllo se la feature si chiama "_FloatingFeature"

        If objIShape.name = FLOATING_FEATURE_NAME Then
            ' Leaving here, before the Try, means the counter is not advanced and the shape is not
            ' added to m_objHIShapeSupp.
            Return False

        End If

        Try
            Dim iSupp As Integer = 0
            'Qui posso anche vedere se l'hshape è una foratura o sono proiezioni generiche.
            'Tengo traccia delle foranure che non vengono esportate
            If Not m_objHIShapeSupp Is Nothing Then
                iSupp = m_objHIShapeSupp.Length
            End If
            ' Grows the array by one slot and keeps the old entries. With three stored shapes,
            ' Length is 3, so the new upper bound is 3 and the shape goes at index 3. When the
            ' array is Nothing, a one-element array is made.
            ReDim Preserve m_objHIShapeSupp(iSupp)
            m_objHIShapeSupp(iSupp) = objIShape

            'Calculate actual profile center
            'Declare Structure
            Dim SNapX As Double = 0.0
            Dim SNapY As Double = 0.0
            Dim SNapZ As Double = 0.0
            Dim SNapPt As ICVector4d
            Dim cOriginCenter As ICVector4d = m_cOriginPt
            '
            iCount += 1
            ' The shape normal becomes the snapping normal. It passes through m_cMtrx, the same
            ' matrix later used for positions and the extrusion direction, so all written values
            ' share one frame.
            objIShape.GetNormal(SNapX, SNapY, SNapZ)
            SNapPt = New ICVector4d
            SNapPt.SetPosition(SNapX, SNapY, SNapZ)
            SNapPt = m_cMtrx.MultiplyByVector(SNapPt)
            'SNAP
            If bAsText Then

                ' Only text features get this Rotate(1, 180) on the already transformed snapping
                ' normal.
                SNapPt.Rotate(1, 180)

            End If

            '
            dDThickness = Utils.getHoleDepth(objIShape)

            'get the variable
            strName = ""
            If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                objIVar = objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                iVarNum = objIVar.Variable(EyeVariableComponentVariables.triNumber, 1).value
                ' The written name comes from the triName variable at index 3, while the text
                ' check above reads index 1.
                strName = objIVar.Variable(EyeVariableComponentVariables.triName, 3).Value
            End If

            'check if the hole is a cylinder 
            dDHeight = Utils.IsThisShapeACylinder(objIShape)
            dDHeight = 0.0
            iVarNum = 0

            ' The extrusion direction is the normal of the first profile component. It is taken
            ' into parent space by the shape's own transform, then into the export frame by
            ' m_cMtrx, in that order.
            Dim myProfile As Object = objIShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile
            myProfile.GetNormal(SNapX, SNapY, SNapZ)
            cPt4d = New ICVector4d
            cPt4d.SetPosition(SNapX, SNapY, SNapZ)
            Dim cShape As Object = New ICShape
            cShape.Shape = objIShape
            Dim oMatrix As ICMatrix4d
            oMatrix = cShape.SizeboxToParentTransform
            'Transform the point with the same matrix from INI file to the actual profile center translation
            cPt4d = oMatrix.MultiplyByVector(cPt4d)
            cPt4d = m_cMtrx.MultiplyByVector(cPt4d)

            ' A positive height selects the cylinder record form (ProfForo 1, with centre and
            ' height). Otherwise the general form (ProfForo 2) is written, followed by its
            ' profile.
            If dDHeight > 0.0 Then
                Dim cLocalCenter As New ICVector4d
                Dim dfoX As Double
                Dim dfoY As Double
                Dim dfoZ As Double

                Dim iz As IZElement
                iz = Utils.XformShapeToIZElement(objIShape)

                Dim zs As IZSceneElement
                zs = iz
                Dim mt As IZMathMatrix
                mt = zs.GetTransformToParent()
                mt.GetTranslation(dfoX, dfoY, dfoZ)
                dfoX *= 1000
                dfoY *= 1000
                dfoZ *= 1000

                ' The shape position is mapped by m_cMtrx, and then the origin point is
                ' subtracted. With an identity matrix, position (100, 50, 0) and origin (20, 10,
                ' 0) give the written centre (80, 40, 0).
                Utils.GetShapePosition(objIShape, dDBorderX, dDBorderY, dDBorderZ)
                'SNap the Origin of the HShape
                cLocalCenter.SetPosition(dDBorderX, dDBorderY, dDBorderZ)
                cLocalCenter = m_cMtrx.MultiplyByVector(cLocalCenter)

                'Subtract the profile center
                cLocalCenter.SubtractVector(cOriginCenter)

                'Write the cylinder
                cStreamWriter.WriteLine("#IShape Name :|" & objIShape.name & "|" & strName)
                cStreamWriter.WriteLine("TipoForo_" & iCount & "|1")
                cStreamWriter.WriteLine("ProfForo_" & iCount & "|1")
                cStreamWriter.Write("Foro_" & iCount & "|")
                ' FormatNumber keeps a leading zero, drops parentheses and grouping, and the comma
                ' is replaced so decimals are always a dot. For 0.5 at precision 3, an Italian
                ' locale gives "0,500", which becomes "0.500".
                cStreamWriter.Write(FormatNumber(cLocalCenter.X, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(cLocalCenter.Y, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(cLocalCenter.Z, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(dDHeight, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(dDThickness, m_iPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                ' Normal components use m_iNormalPrecision, while coordinates, height and depth
                ' use m_iPrecision.
                cStreamWriter.Write(FormatNumber(SNapPt.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(SNapPt.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(SNapPt.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                ' The line ends with the variable number and no trailing separator, unlike the
                ' fields before it.
                cStreamWriter.Write(iVarNum)
                cStreamWriter.WriteLine()
                'Write the Extrusion
                cStreamWriter.Write("Estrusione|")
                cStreamWriter.Write(FormatNumber(cPt4d.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(cPt4d.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(cPt4d.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.WriteLine()
            Else
                'General Extrusion
                cStreamWriter.WriteLine("#IShape Name :|" & objIShape.name & "|" & strName)
                ' TipoForo code 20 marks a text feature, and 1 any other extrusion.
                If bAsText Then cStreamWriter.WriteLine("TipoForo_" & iCount & "|20") Else cStreamWriter.WriteLine("TipoForo_" & iCount & "|1")

                cStreamWriter.WriteLine("ProfForo_" & iCount & "|2")
                cStreamWriter.Write("Foro_" & iCount & "|")
                ' The general form carries only the depth before the normal, with no centre or
                ' height.
                cStreamWriter.Write(FormatNumber(dDThickness, m_iPrecision, TriState.True, TriState.False, TriState.False).ToString.Replace(",", ".") & "|")

                'snapping normal
                cStreamWriter.Write(FormatNumber(SNapPt.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(SNapPt.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(SNapPt.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(iVarNum)
                cStreamWriter.WriteLine()
                'Write the Extrusion
                cStreamWriter.Write("Estrusione|")
                cStreamWriter.Write(FormatNumber(cPt4d.X, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(cPt4d.Y, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.Write(FormatNumber(cPt4d.Z, m_iNormalPrecision, TriState.True, TriState.False, TriState.False).Replace(",", ".") & "|")
                cStreamWriter.WriteLine()

                ' Only the general form is followed by its profile geometry, passed with False as
                ' the last argument.
                ExportProfile(objIShape, myProfile, cStreamWriter, False)
            End If
            Return True
        Catch ex As Exception
            ' By this point the counter may already have been incremented and the shape added to
            ' m_objHIShapeSupp, and part of the record may already be in the stream. A failure
            ' still reports False after the message names the INI file being processed.
            MessageBox.Show("Error " & ex.ToString & vbCrLf & vbCrLf & "In ElriNia.ExportExtrudeHShape" & _
                            vbCrLf & "Elaborating " & m_strExportINIFile, "Jalsario Engineering", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
#End Region

End Class
