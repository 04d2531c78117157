Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Windows.Forms
Imports EyeShapeComponentTypes = DordaTra.EyeShapeComponentTypes
Imports EyeShapeComponentVariableTypes = DordaTra.EyeShapeComponentVariableTypes
Imports EyePositionAndAnchorComponentVariables = DordaTra.EyePositionAndAnchorComponentVariables

Imports ICAO = ICAOCommon
Imports ICADAPI = interop.ValvaVik
Imports DrillLib = GARDENIADrill
Imports HardwareLib = SollaTra
Imports psType = GARDENIAPannello.CmdParserNS.parsecommands.ICProtoSectionCommand.eProtoSectionType

Partial Public Class ExportToQCAM

	'*********************************** >
	'* global variables used
	'*********************************** <

	'*********************************** >
	' ' converts a point given in part `A' coordinates (objPartSource) to part `B' coordinates (objPartDest). The source point is given in `cPoint'.
	'*********************************** <
	Private Function ConvertPointToPartCoordinates(cPoint As ICAO.ICVector4d,
												   objPartSource As Object, objPartDest As Object) As ICAO.ICVector4d
		Dim cVector4 As ICAO.ICVector4d = Nothing
		Dim dX, dY, dZ, dAngle, dAngle1, dAngle2, dAngle3, dAngle4 As Double

		Dim mtrxSource As ICAO.ICMatrix4d = Utils.PositionTransform(objPartSource)
		Dim mtrxDest As ICAO.ICMatrix4d = Utils.PositionTransform(objPartDest)
		mtrxDest.GetVectorAxisAndAngle(cVector4, dAngle)
		mtrxDest.GetTranslation(dX, dY, dZ)

		mtrxSource.SetRotationAboutArbitraryAxis(cVector4, -dAngle, True)
		mtrxSource.MultiplySelfByMatrix(Utils.GetAnchorMtrx(objPartDest))
		mtrxSource.GetAxisAndAngle(dAngle1, dAngle2, dAngle3, dAngle4)    ' this actually sets the matrix, does nothing else

		Dim vectTmp As ICAO.ICVector4d = New ICAO.ICVector4d
		' The point is first made relative to the destination origin and then rotated by the
		' inverse of the destination rotation. For example, with the destination at (100,0,0)
		' turned 90 degrees about Z, the point (100,10,0) becomes (0,10,0) and then (10,0,0).
		vectTmp.SetPosition(cPoint.X - dX, cPoint.Y - dY, cPoint.Z - dZ)
		vectTmp.RotateAboutArbitraryAxis(cVector4, -dAngle)

		ConvertPointToPartCoordinates = vectTmp

	End Function

	' *********************************************
	'* Definition:
	'* Given a body, the function returns the top face ID
	'*
	'* Output:
	'* LONG - the face Id
	' *********************************************
	Private Function GetIdOfTopFace() As Long
		Dim lFaceID As Long = 0
		Try
			Dim objFacesID As Object
			objFacesID = m_cIZBody.GetFaceIds
			lFaceID = searchRefFace(objFacesID, False)

			GetIdOfTopFace = lFaceID
		Catch ex As Exception
			' For a Long, Nothing is 0, so an exception gives 0, while a body with no usable
			' planar face gives -1.
			GetIdOfTopFace = Nothing
		End Try
	End Function 'getIdOfTopFace

	'********************************************************************************************************
	' procedura che cerca la faccia piu grande
	'*******************************************************************************************************
	Private Function searchRefFace(ByRef oFacesID As Object, bSearchOpposite As Boolean) As Long
		Dim iIndex, iSelIndex As Integer
		Dim pos As ICADAPI.ZMathPoint = Nothing
		Dim dir As ICADAPI.ZMathVector = Nothing
		Dim dMaxArea, dArea As Double
		' This stays -1 when no planar face with an id above 0 has an area above zero.
		Dim lSelFace As Long = -1
		Dim v As Object
		Dim iSelFace As Integer = -1

		Dim face As ICADAPI.IZBodyFace
		face = m_cIZBody

		'** elabora tutte le facce del body
		For iIndex = 0 To UBound(oFacesID)

			If oFacesID(iIndex) > 0 Then
				' The default member of the body face gives the surface type, and only planar
				' faces can serve as a flat reference.
				If face(oFacesID(iIndex)) = ICADAPI.eZSurfaceType.Z_SURFACE_PLANE Then
					Dim face_ As ICADAPI.IZFace
					Dim density As Double

					face_ = face.GetFace(oFacesID(iIndex))
					face_.GetArea(0.01, density, dArea)
					System.Diagnostics.Debug.Print("Face " & oFacesID(iIndex) & "Area: " &
												   dArea * 1000)

					' The comparison is strict, so among equal areas the first face found is kept.
					If dArea > dMaxArea Then
						dMaxArea = dArea
						lSelFace = oFacesID(iIndex)
						iSelFace = iIndex
					End If
				End If
			End If

		Next iIndex

		searchRefFace = lSelFace

	End Function 'searchRefFace

	'********************************************************************************************************
	' Cerca la faccia opposta a quella di riferimento
	'*******************************************************************************************************
	Private Function searchOppositeRefFace(vFacesID As Object, ByRef lIDFace As Long) As Boolean
		Dim iIndex As Integer
		Dim pos As ICADAPI.ZMathPoint = Nothing
		Dim dir As ICADAPI.ZMathVector = Nothing
		Dim theVectForDirFace As ICAO.ICVector4d = New ICAO.ICVector4d
		Dim theVectOfFace As ICAO.ICVector4d = New ICAO.ICVector4d

		searchOppositeRefFace = False

		Dim face As ICADAPI.IZBodyFace
		face = m_cIZBody

		face.GetFaceMidInfo(lIDFace, pos, dir)
		System.Diagnostics.Debug.Print("RefFace Direction : ",
									   dir.X, dir.Y, dir.Z)

		theVectForDirFace.SetPosition(dir.X, dir.Y, dir.Z)

		For iIndex = 0 To UBound(vFacesID)
			' The reference face itself and ids of 0 or below are skipped.
			If vFacesID(iIndex) > 0 And vFacesID(iIndex) <> lIDFace Then
				If face(vFacesID(iIndex)) = ICADAPI.eZSurfaceType.Z_SURFACE_PLANE Then
					face.GetFaceMidInfo(vFacesID(iIndex), pos, dir)
					System.Diagnostics.Debug.Print("RefFace Found : ",
												   dir.X, dir.Y, dir.Z)

					theVectOfFace.SetPosition(dir.X, dir.Y, dir.Z)
					' The result is True as soon as one other planar face has its mid normal
					' pointing exactly opposite to the reference normal; lIDFace itself is left
					' unchanged.
					If theVectForDirFace.GetColinearStatus(theVectOfFace) =
					   ICAO.ICVector4d.ICColinearStatus.ICCS_OPPOSITE_DIRECTION Then

						searchOppositeRefFace = True
						Exit For
					End If
				End If
			End If
		Next

	End Function 'searchOppositeRefFace

	'********************************************************************************************************
	' build the transformation matrix to operate transformation on part
	'*******************************************************************************************************
	Private Function GetTransformationMatrix(cIZElement As ICADAPI.IZElement) As ICAO.ICMatrix4d

		Dim face As ICADAPI.IZBodyFace
		face = m_cIZBody

		' Prendo il riferimento (punto e direzione ) di TBB1 la faccia superiore
		Dim pos As ICADAPI.ZMathPoint = Nothing
		Dim dir As ICADAPI.ZMathVector = Nothing


		face.GetFaceMidInfo(m_lIDFace, pos, dir)
		System.Diagnostics.Debug.Print("Plane Origin  " & pos.X * 1000 & "  " & pos.Y * 1000 & "  " & pos.Z * 1000)
		System.Diagnostics.Debug.Print("Plane Normal  " & dir.X & "   " & dir.Y & "   " & dir.Z)

		Dim cRotMtrx As ICAO.ICMatrix4d = New ICAO.ICMatrix4d
		Dim cVctSourceDir, cVctPosition, cVctDestDir, cVctAxis As ICAO.ICVector4d
		cVctSourceDir = New ICAO.ICVector4d
		cVctPosition = New ICAO.ICVector4d
		cVctDestDir = New ICAO.ICVector4d
		cVctAxis = New ICAO.ICVector4d

		' Reversing a normal whose components add up below zero makes a face whose normal points
		' down behave like one pointing up, so (0,0,-1) becomes (0,0,1) and the rotation from +Z is
		' the identity; a tilted normal keeps its line.
		Dim dSign As Double = If(dir.X + dir.Y + dir.Z < 0, -1.0, 1.0)
		cVctDestDir.SetPosition(dSign * dir.X, dSign * dir.Y, dSign * dir.Z)
		cVctPosition.SetPosition(pos.X * 1000, pos.Y * 1000, pos.Z * 1000)

		cVctSourceDir.SetPosition(0, 0, 1)
		Dim cOriginPosition As New ICAO.ICVector4d
		cOriginPosition.SetPosition(0, 0, 0)

		cRotMtrx.SetRotationFromPtAndVecToPtAndVec(cOriginPosition, cVctSourceDir, cVctPosition, cVctDestDir)

		Dim dAngle As Double
		' This axis and angle are read before any mirroring, so the reversed-top branch can take
		' exactly this rotation back out of the global transform.
		cRotMtrx.GetVectorAxisAndAngle(cVctAxis, dAngle)

		Dim iPrimaryMirrored As Integer = isTShapeMirrored(m_objTShapePart)
		If iPrimaryMirrored > 0 Then
			Utils.mirrorTheMatrix(cRotMtrx, iPrimaryMirrored)
		End If

		'* create transform that are applied to molds
		Dim vMax As Object
		Dim cPolyPoint, poly2Print As ICAO.ICVector4d
		cPolyPoint = New ICAO.ICVector4d
		poly2Print = New ICAO.ICVector4d

		m_cOriginPt = New ICAO.ICVector4d

		vMax = face.GetFaceBoundingBox(m_lIDFace)

		' The first three bounding-box values, scaled by 1000 like the face position, are rotated
		' to give the machining origin.
		cPolyPoint.SetPosition(vMax(0) * 1000, vMax(1) * 1000, vMax(2) * 1000)
		cPolyPoint = cRotMtrx.MultiplyByVector(cPolyPoint)

		m_cOriginPt.SetPosition(cPolyPoint.X, cPolyPoint.Y, cPolyPoint.Z)

		GetTransformationMatrix = cRotMtrx

		'* if th top is reversed update the transform matrix
		If Utils.IsTopReversedInConfiguration4(m_objTShapePart.instanceshape) Then
			Dim sceneTop As ICADAPI.IZSceneElement = m_cIZElement
			Dim mtxActiveTop As ICADAPI.IZMathMatrix = sceneTop.GetTransformToGlobal

			Dim msTopRefFaceMtx As ICAO.ICMatrix4d = Utils.GetMatrix4dFromArray(mtxActiveTop.Data, m_objICPage)

			msTopRefFaceMtx.SetRotationAboutArbitraryAxis(cVctAxis, -dAngle, False)
			msTopRefFaceMtx.GetVectorAxisAndAngle(cVctAxis, dAngle)

			m_cOriginPt.SetPosition(0, 0, 0)
			If (iPrimaryMirrored > 0) Then
				Utils.mirrorTheMatrix(msTopRefFaceMtx, iPrimaryMirrored)
			End If

			GetTransformationMatrix = msTopRefFaceMtx

		End If


	End Function 'getTransformationMatrix


	'Funzione che cerca nella parte primaria e itera tutte le parenti se e' mirrorata
	Private Function isTShapeMirrored(objTreeShape As Object) As Long
		Dim bFlip As Long
		Dim objParent As Object
		Dim lID As Long
		Dim lResult As Long = 0

		bFlip = isShapeMirrored(objTreeShape.InstanceShape)
		' Mirror flags are combined by XOR, so the result is the parity of mirrors along the
		' chain: two mirrored levels cancel out and leave 0.
		lResult = lResult Xor bFlip
		' carichiamo il parent della figura primaria
		objParent = objTreeShape

		On Error Resume Next
		Do
			' lID is reset on every pass, so a failed tsid read leaves it at 0 and the walk stops
			' at the first parent without an id.
			lID = 0
			Err.Clear()
			objParent = objParent.Parent
			If Err.Number <> 0 Then Exit Do
			lID = objParent.tsid

			If lID Then
				' A parent's flip is only applied when no error has been raised while reaching it.
				If (Err.Number) = 0 Then
					' A failed read counts as not mirrored, not as the level below.
					bFlip = 0
					bFlip = isShapeMirrored(objParent.InstanceShape)
					lResult = lResult Xor bFlip
				End If
			Else
				Exit Do
			End If
		Loop While (lID Or Err.Number)

		On Error GoTo 0

		isTShapeMirrored = lResult

	End Function 'isTShapeMirrored

	' Funzione che verifica se la shape e' mirrorata
	Private Function isShapeMirrored(ctShape As Object) As Long
		Dim theLoc As Object
		theLoc = ctShape.Components(EyeShapeComponentTypes.triPosition).Item(1)

		isShapeMirrored = theLoc.Variable(EyePositionAndAnchorComponentVariables.triMirror).Value

	End Function 'isShapeMirrored


End Class
