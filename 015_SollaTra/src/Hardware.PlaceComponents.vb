' Places hardware components along a panel edge, either as real library models or as previews.
' PlaceHWComponents first chooses which HWConfiguration entries apply, using the rule index, the
' placement length and the panel thickness. For each chosen entry it ensures the shared
' m_objAssElements assembly exists, then names and positions that assembly. It then trims leftover
' shapes and steps through the entry's elements, passing each position to PlaceHWComponent.
' PlaceHWComponent mirrors Y when the normal is reversed, then routes each point to the real or
' the preview placer.
#Region "IMPORTS"

Imports DordaTra.EyeShapeComponentTypes
Imports System.Math
Imports System.Collections.Generic
Imports System.Windows.Forms

#End Region

Partial Public Class Hardware

#Region "PlaceHWComponents"
	''' <summary>
	''' Returns True only after every selected configuration has been placed and the page updated.
	''' Every early exit leaves the default False.
	''' </summary>
	Public Function PlaceHWComponents(ByVal iIdxRule As Integer, ByVal bRealCom As Boolean, ByVal bApplyDrill As Boolean, Optional ByVal dLength As Double = 0) As Boolean

		' Exit Function here returns False, since the function result was never set.
		If m_objTShapePart Is Nothing Then Exit Function

		Dim dblTPartThickness As Double = Utils.GetPanelValue_S(m_objTShapePart.instanceshape)
		Dim dblLengthToUse As Double = 0
		' Placement direction 1 measures along m_dblLX, and any other value measures along
		' m_dblLY.
		If m_iAxPlacementDir = 1 Then
			dblLengthToUse = m_dblLX
		Else
			dblLengthToUse = m_dblLY
		End If
		' A nonzero dLength overrides the panel length for both selection and CalculateValues. A
		' zero dLength takes the panel length instead.
		If dLength = 0 Then dLength = dblLengthToUse Else dblLengthToUse = dLength


		'---- Trova la configurazione corretta da applicare

		Dim cCurrentConfig As HWConfiguration = Nothing
		' m_iIdxConfig ends as the index of the last accepted configuration, or -1 when a grid
		' search accepts none.
		m_iIdxConfig = 0
		Dim arConfigAll As New ArrayList
		' The automatic search runs only for rule 0 with real components. Other calls take all
		' configurations, the configuration at index iIdxRule, or both.
		If (iIdxRule = 0) And (bRealCom) Then
			If m_cConfigurations.Count = 1 Then
				cCurrentConfig = m_cConfigurations.Item(0)
				arConfigAll.Add(cCurrentConfig)
			ElseIf m_cConfigurations.Count > 1 Then
				cCurrentConfig = m_cConfigurations.Item(0)
				If cCurrentConfig.NotInGrid = False Then
					' These start huge, so the first configuration that fits is accepted; a later
					' one is accepted only if its gap is equal or smaller.
					Dim dblDeltaL As Double = 9999999999999.0
					Dim dblDeltaThick As Double = 9999999999999.0
					m_iIdxConfig = -1

					'800- Ordina le configurazioni
					m_cConfigurations.Sort(New HWConfigComparer)
					' sMinDelta is the largest excess of configuration thickness over panel
					' thickness that is still accepted.
					Dim sMinDelta As Double = GetMinDeltaS(dblTPartThickness)
					Dim sPrevFileName As String = ""

					For i As Integer = 0 To m_cConfigurations.Count - 1
						cCurrentConfig = CType(m_cConfigurations.Item(i), HWConfiguration)
						' Clamping keeps the Length comparisons below within the same huge bound
						' used for the initial delta.
						If cCurrentConfig.Length > 9999999999999.0 Then cCurrentConfig.Length = 9999999999999.0
						If Not m_bGridMultiPlacement Then sPrevFileName = cCurrentConfig.HWFileName
						If cCurrentConfig.HWFileName <> sPrevFileName Then
						End If
						' A configuration qualifies only if its Length is at least the rounded
						' placement length. For example, a length of 600 rejects Length 500 and
						' accepts 700.
						If Math.Round(dblLengthToUse, 4) <= cCurrentConfig.Length Then
							' Accepted entries are added to the list, not swapped in, so earlier
							' wider fits remain. With a length of 600, Length 800 followed by
							' Length 700 keeps both, while 700 followed by 800 keeps only 700.
							If Math.Abs(Math.Round(dblLengthToUse, 4) - cCurrentConfig.Length) <= dblDeltaL Then
								' A Thickness of 0 accepts any panel thickness.
								If cCurrentConfig.Thickness = 0 Then
									m_iIdxConfig = i
									dblDeltaL = Math.Abs(Math.Round(dblLengthToUse, 4) - cCurrentConfig.Length)
									arConfigAll.Add(cCurrentConfig)
								Else
									' The panel must not exceed the configuration thickness, and
									' the surplus must not exceed sMinDelta.
									If Math.Round(dblTPartThickness, 4) <= cCurrentConfig.Thickness Then
										If cCurrentConfig.Thickness - Math.Round(dblTPartThickness, 4) <= sMinDelta Then
											m_iIdxConfig = i
											dblDeltaL = Math.Abs(Math.Round(dblLengthToUse, 4) - cCurrentConfig.Length)
											arConfigAll.Add(cCurrentConfig)
										End If
									End If
								End If
							End If
						End If
						sPrevFileName = cCurrentConfig.HWFileName
					Next i
				Else
					' When the first configuration is marked NotInGrid, every configuration is
					' used together, with no filtering.
					For i As Integer = 0 To m_cConfigurations.Count - 1
						cCurrentConfig = CType(m_cConfigurations.Item(i), HWConfiguration)
						arConfigAll.Add(cCurrentConfig)
					Next i
				End If
			End If
		Else
			' Rule 1000, or any real-component call with a nonzero rule, uses all configurations.
			If bRealCom Or iIdxRule = 1000 Then
				For i As Integer = 0 To m_cConfigurations.Count - 1
					cCurrentConfig = m_cConfigurations.Item(i)
					arConfigAll.Add(cCurrentConfig)
				Next i
			End If
			' An out-of-range rule selects nothing here. A negative rule falls back to index 0,
			' and only preview calls add it to the list.
			If iIdxRule < m_cConfigurations.Count Then
				If iIdxRule < 0 Then iIdxRule = 0
				cCurrentConfig = CType(m_cConfigurations.Item(iIdxRule), HWConfiguration)
				If Not bRealCom Then arConfigAll.Add(cCurrentConfig)
			End If
		End If

		' Two or more selected configurations put the assembly into multi-configuration mode. That
		' mode changes the naming and zeroes one axis expression below.
		m_bMultiConfig = False
		If arConfigAll.Count > 1 Then m_bMultiConfig = True
		'-------------------------------------------------------

		Dim iCountCP = 0
		' An empty selection returns False before the assembly is created or changed.
		If arConfigAll.Count <= 0 Then Exit Function

		For iJ As Integer = 0 To arConfigAll.Count - 1
			' iCountCP runs across all configurations, giving each component a number that is
			' unique for the whole call.
			iCountCP += 1
			cCurrentConfig = CType(arConfigAll.Item(iJ), HWConfiguration)
			If cCurrentConfig Is Nothing Then Continue For
			' Step and start values are derived from the effective length before any coordinate is
			' read from this configuration.
			cCurrentConfig.CalculateValues(dLength)
			' The assembly is created once and then reused by every configuration and every later
			' call.
			If m_objAssElements Is Nothing Then
				m_objAssElements = Utils.CreateElementsAssembly(m_objTShapePart.instanceshape)
				m_cIZAssElements = Utils.XformShapeToIZElement(m_objAssElements)
			End If
			If m_objAssElements Is Nothing Then Return False
			' An edited assembly keeps the position the dialog set (PosX/PosY/PosZ), which the
			' stored one read back next would otherwise replace.
			If m_bOnEdit Then SetPositionParameters()
			GetPositionParameters()
			' In multi mode, the position expression across the placement axis is forced to 0: X
			' when placing along Y, and Y otherwise.
			If arConfigAll.Count > 1 Then
				m_objAssElements.Name = "HW-MultiConfig"
				If m_iAxPlacementDir = 2 Then
					SetParamExpression_X("0")
				Else
					SetParamExpression_Y("0")
				End If
			Else
				m_objAssElements.Name = cCurrentConfig.HWName & " [" & cCurrentConfig.Elements & "]"
				SetParametricalPosition(cCurrentConfig.PositionalParam)
			End If

			m_objAssElements.Suppressed = False

			SetHWAssemblyPosition()
			SetGridMultiPlacement(m_objAssElements, m_bGridMultiPlacement)

			If (Not m_cLblHWElmCount Is Nothing) Then
				' The label is treated as a running total. Each configuration adds its Elements to
				' whatever number the label already shows.
				m_cLblHWElmCount.Text = CStr(Val(m_cLblHWElmCount.Text) + cCurrentConfig.Elements)
				m_cLblHWElmCount.Refresh()
			End If

			Dim tGroup = m_objAssElements.Components(triGroup).Item(1)
			Dim objShapes = tGroup.Shapes

			'se un componente viene spostato fuori dalla loop(es con i pulsanti h e v) dalla prima config, quando metto la seconda config nella loop ho due componenti, e la seconda  e maggiore della prima
			'quindi rimuovere prima i componenti il cui index e maggiore della configurazione in uso, e non rimuovere gli altri componenti
			Dim dx As Double
			Dim dy As Double
			Dim dz As Double


			If objShapes.Count > 0 Then
				' Shapes belonging to configuration indices beyond the last selected one are
				' removed first. Removal runs from the end of the list backwards.
				Dim arListShapesToRemove As ArrayList = GetShapesGreatherThanConfig(objShapes, arConfigAll.Count - 1)
				For i As Integer = arListShapesToRemove.Count - 1 To 0 Step -1
					objShapes.remove(arListShapesToRemove.Item(i))
				Next
				arListShapesToRemove = GetShapesRelatedToConfig(objShapes, iJ)
				' Only the first Elements shapes of this configuration are kept. For example, with
				' 3 elements and 5 related shapes, list items 4 and 3 are removed.
				If arListShapesToRemove.Count > cCurrentConfig.Elements Then
					For i As Integer = arListShapesToRemove.Count - 1 To cCurrentConfig.Elements Step -1
						objShapes.remove(arListShapesToRemove.Item(i))
					Next
				End If
			End If

			' These defaults are the straight-edge start for modes 0, 2 and 3, which do not reset
			' them.
			If m_iAxPlacementDir = 1 Then
				dx = cCurrentConfig.StartDistance
				dy = 0
			Else
				dy = cCurrentConfig.StartDistance
				dx = 0
			End If
			' dz is the distance travelled along a curved edge. The arc angle is derived from it,
			' not from dx or dy.
			dz = cCurrentConfig.StartDistance
			Dim arCylinderEdge As Double
			Dim arCylinderAngle As Double
			' Modes 0 to 2 advance by StepDist and modes 3 and 4 by StepCalculated. Mode 4 also
			' shifts each point sideways by StepDist.
			Select Case cCurrentConfig.Mode
				Case 0
					'-------------------
					If m_bPlacementOnEdge Then
						dy = cCurrentConfig.StartDistance
						dx = 0
						If getRadiusCurvedEdge(arCylinderEdge) Then
							' The angle in degrees is the arc length divided by the radius,
							' converted from radians. For example, R = 100 and dz = 157.08 give
							' 90°, so dy ≈ 0 and dx = 100 × m_iXDirection.
							arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
							dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
							dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection

						End If
					End If
					PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, 1, cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					' The first element is placed before the loop, so the loop places the
					' remaining Elements - 1. Elements of 1 or less gives a single placement.
					For i As Integer = 1 To cCurrentConfig.Elements - 1
						If m_bPlacementOnEdge Then
							dz = dz + cCurrentConfig.StepDist
							dy = dy + cCurrentConfig.StepDist
							dx = 0
							' The radius is queried only once before the loop. A zero radius,
							' meaning a straight edge, keeps the linear dy and leaves the angle at
							' 0.
							If arCylinderEdge > 0 Then
								arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
								dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
								dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
							End If
						Else
							If m_iAxPlacementDir = 1 Then
								dx += cCurrentConfig.StepDist
								dy = 0
							Else
								dy += cCurrentConfig.StepDist
								dx = 0
							End If
						End If
						iCountCP += 1
						PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, (i + 1), cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					Next
				Case 1
					'-------------------
					If m_bPlacementOnEdge Then
						dy = cCurrentConfig.StartDistance
						dx = 0
						If getRadiusCurvedEdge(arCylinderEdge) Then
							arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
							dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
							dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
						End If
					Else
						' Mode 1 resets the straight-edge start explicitly. This gives the same
						' values as the defaults set before the Select.
						If m_iAxPlacementDir = 1 Then
							dx = cCurrentConfig.StartDistance
							dy = 0
						Else
							dy = cCurrentConfig.StartDistance
							dx = 0
						End If
					End If
					PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, 1, cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					For i As Integer = 1 To cCurrentConfig.Elements - 1
						If m_bPlacementOnEdge Then
							dz = dz + cCurrentConfig.StepDist
							dy = dy + cCurrentConfig.StepDist
							dx = 0
							If arCylinderEdge > 0 Then
								arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
								dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
								dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
							End If
						Else
							If m_iAxPlacementDir = 1 Then
								dx += cCurrentConfig.StepDist
								dy = 0
							Else
								dy += cCurrentConfig.StepDist
								dx = 0
							End If
						End If
						iCountCP += 1
						PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, (i + 1), cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					Next
				Case 2
					'-------------------
					If m_bPlacementOnEdge Then
						dy = cCurrentConfig.StartDistance
						dx = 0
						If getRadiusCurvedEdge(arCylinderEdge) Then
							arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
							dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
							dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
						End If
					End If
					PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, 1, cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					For i As Integer = 1 To cCurrentConfig.Elements - 1
						If m_bPlacementOnEdge Then
							dz = dz + cCurrentConfig.StepDist
							dy = dy + cCurrentConfig.StepDist
							dx = 0
							If arCylinderEdge > 0 Then
								arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
								dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
								dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
							End If
						Else
							If m_iAxPlacementDir = 1 Then
								dx += cCurrentConfig.StepDist
								dy = 0
							Else
								dy += cCurrentConfig.StepDist
								dx = 0
							End If
						End If
						iCountCP += 1
						PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, (i + 1), cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					Next
				Case 3
					'-------------------
					If m_bPlacementOnEdge Then
						dy = cCurrentConfig.StartDistance
						dx = 0
						If getRadiusCurvedEdge(arCylinderEdge) Then
							arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
							dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
							dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
						End If
					End If
					PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, 1, cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					For i As Integer = 1 To cCurrentConfig.Elements - 1
						If m_bPlacementOnEdge Then
							' Mode 3 follows the same path as mode 2 but spaces elements by
							' StepCalculated.
							dz = dz + cCurrentConfig.StepCalculated
							dy = dy + cCurrentConfig.StepCalculated
							dx = 0
							If arCylinderEdge > 0 Then
								arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
								dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
								dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
							End If
						Else
							If m_iAxPlacementDir = 1 Then
								dx += cCurrentConfig.StepCalculated
								dy = 0
							Else
								dy += cCurrentConfig.StepCalculated
								dx = 0
							End If
						End If
						iCountCP += 1
						PlaceHWComponent(dx, dy, cCurrentConfig.ZPosition, iCountCP, (i + 1), cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					Next
				Case 4
					'-------------------
					Dim dDX As Double = 0
					Dim dDY As Double = 0
					' On an edge, dDX and dDY stay 0, so mode 4 adds no offset there.
					If m_bPlacementOnEdge Then
						dy = cCurrentConfig.StartDistance
						dx = 0
						If getRadiusCurvedEdge(arCylinderEdge) Then
							arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
							dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
							dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
						End If
					Else
						If m_iAxPlacementDir = 1 Then
							dDX = cCurrentConfig.StepDist
							dy = 0
						Else
							dDY = cCurrentConfig.StepDist
							dx = 0
						End If
					End If
					' The first element is always shifted by +StepDist along the placement axis.
					PlaceHWComponent(dx + dDX, dy + dDY, cCurrentConfig.ZPosition, iCountCP, 1, cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					For i As Integer = 1 To cCurrentConfig.Elements - 1
						If m_bPlacementOnEdge Then
							dz = dz + cCurrentConfig.StepCalculated
							dy = dy + cCurrentConfig.StepCalculated
							dx = 0
							If arCylinderEdge > 0 Then
								arCylinderAngle = dz * 180 / (PI * arCylinderEdge)
								dy = (arCylinderEdge * Cos(arCylinderAngle * PI / 180.0))
								dx = (arCylinderEdge * Sin(arCylinderAngle * PI / 180.0)) * m_iXDirection
							End If
						Else
							If m_iAxPlacementDir = 1 Then
								dx += cCurrentConfig.StepCalculated
								dy = 0
								' Elements past the midpoint shift by -StepDist instead. For
								' example, length 1000, start 100, StepCalculated 400 and StepDist
								' 32 give 132, 532 and then 868.
								If dx > (dLength / 2) Then dDX = -cCurrentConfig.StepDist Else dDX = cCurrentConfig.StepDist
							Else
								dy += cCurrentConfig.StepCalculated
								dx = 0
								If dy > (dLength / 2) Then dDY = -cCurrentConfig.StepDist Else dDY = cCurrentConfig.StepDist
							End If
						End If
						iCountCP += 1
						PlaceHWComponent(dx + dDX, dy + dDY, cCurrentConfig.ZPosition, iCountCP, (i + 1), cCurrentConfig, bRealCom, bApplyDrill, arCylinderAngle, iJ)
					Next
			End Select
		Next

		' A single page update after all placements refreshes the drawing once.
		m_objTShapePart.instanceshape.Page.Update()
		PlaceHWComponents = True

	End Function

	''' <summary>
	''' iNumElm is the call-wide number used for previews. iNumElmInConf is the number within the
	''' configuration and must fit a Short for real components.
	''' </summary>
	Private Sub PlaceHWComponent(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, ByVal iNumElm As Integer, ByVal iNumElmInConf As Integer, ByVal cHWConf As HWConfiguration, ByVal bRealComp As Boolean, ByVal bApplyDrill As Boolean, ByVal dAngle As Double, ByVal iConfigIndex As Integer)
		' Negating Y mirrors the point across the placement axis when the panel normal is
		' reversed.
		If m_bNormalReversed Then dy = dy * -1

		If bRealComp Then
			Dim sLibraryPath As String = Utils.GetLibraryFolder
			If Not sLibraryPath.EndsWith("\") Then sLibraryPath += "\"
			Dim sPathHW As String = sLibraryPath & "Hardware\Models\"
			If My.Computer.FileSystem.FileExists(sPathHW & cHWConf.HWDir & "\" & cHWConf.HWFileName) Then
				' The model path under Hardware\Models is checked, but real placement follows
				' either way.
				placeRealHWComponent(dx, dy, dz, CShort(iNumElmInConf), cHWConf, bApplyDrill, dAngle, iConfigIndex)
			Else
				placeRealHWComponent(dx, dy, dz, CShort(iNumElmInConf), cHWConf, bApplyDrill, dAngle, iConfigIndex)
			End If
		Else
			' Previews receive no drill flag or configuration index, only the geometry, the
			' running number and the configuration.
			placePreviewComponent(dx, dy, dz, iNumElm, cHWConf, dAngle)
		End If

	End Sub

#End Region

End Class
