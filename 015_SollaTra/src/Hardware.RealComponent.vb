' Places one hardware component into the assembly for one configuration index, taking it from a
' model file in the hardware library, then names, positions, orients and parameterizes it, and can
' drill the part for it. placeRealHWComponent first looks in the assembly's first group for shapes
' tied to iConfigIndex. A name mismatch discards them all, an empty result loads the model file as
' a new child, and otherwise an existing shape is reused by iNumElm or a new link of the first one
' is made. Whichever shape results then goes through the same placement steps and ends in
' ApplyAutoParamToHW, which binds its AutoHWLength parameter to the panel. Much of the behaviour
' is steered by class fields such as the face index, the normal-reversal, mirror and edge flags,
' and the direction values.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports GARDENIAPannello.Elem.utils
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports GARDENIASafeLib
Imports SollaTra.ParamUtils
Imports SollaTra.Utils
Imports GARDENIADrill
Imports interop

Partial Public Class Hardware

    ' INIZIO 06-04-2022
    ' FINE 06-04-2022


    ' INIZIO 24-11-2021
    Private Sub placeRealHWComponent(dx As Double, dy As Double, dz As Double, iNumElm As Short, cHWConf As HWConfiguration,
                                     bApplyDrill As Boolean, dAngle As Double, iConfigIndex As Integer)

        ' Check Existent Shape 
        If (cHWConf.HWFileName <> "") Then

            ' Late-bound Object variables hold tree shapes and their components, so member calls
            ' on them resolve at run time.
            Dim objNewInstanceHW As Object
            Dim cShapeHW As Object
            Dim cGroupVar As Object
            Dim cShapes As Object

            Dim arLinkedShapes As System.Collections.ArrayList
            Dim imax As Integer
            Dim i1 As Integer

            cShapeHW = Nothing

            ' 14/12/2022 Ricreazione in automatico degli eventuali HW eliminati dalla libreria
            ' 07/03/2022
            cGroupVar = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
            ' The search covers only the shapes of the assembly's first group component.
            cShapes = cGroupVar.Shapes

            ' arLinkedShapes decides the path taken below: empty means the model file is loaded as
            ' a new child, and non-empty means an existing shape is reused or linked.
            arLinkedShapes = GetShapesRelatedToConfig(cShapes, iConfigIndex)

            If (arLinkedShapes.Count > 0) Then
                cShapeHW = arLinkedShapes(0)

                ' The first linked shape's name stands for the whole set. When it no longer
                ' matches the configured HWName, every linked shape is removed and the list is
                ' cleared, so the Count = 0 test below sends the flow into loading the model
                ' afresh.
                If cShapeHW.name <> cHWConf.HWName Then

                    imax = arLinkedShapes.Count - 1
                    For i1 = imax To 0 Step -1
                        cShapes.remove(arLinkedShapes(i1))
                    Next
                    ' 29/02/2025
                    arLinkedShapes.Clear()

                Else

                    ' 14/12/2022 Gestione USCITA da libreria
                    Dim sLibraryRoot As String = Utils.GetLibraryFolder()
                    ' Appending the separator keeps the concatenated models path valid whether or
                    ' not the library folder setting ends with one.
                    If sLibraryRoot.EndsWith("\") = False Then sLibraryRoot += "\"

                    ' Models are looked up under Hardware\Models\ inside the library root, in the
                    ' subfolder named by HWDir.
                    Dim sPath As String = sLibraryRoot + "Hardware\Models\"

                    ' When the shape is kept but its model file is not in the configured folder,
                    ' the directory and file name are handed to SaveHWElementInLibrary; the shape
                    ' itself is not reloaded here.
                    If Not My.Computer.FileSystem.FileExists(sPath + cHWConf.HWDir + "\" + cHWConf.HWFileName) Then
                        SaveHWElementInLibrary(cHWConf.HWDir, cHWConf.HWFileName)
                    End If


                End If


            End If

            ' Cleared so that the shape used from here on is always the one picked or created in
            ' the branch below, never the first linked shape read above.
            cShapeHW = Nothing

            If (arLinkedShapes.Count = 0) Then

                ' 07/03/2022

                ' 06/07/2022 Inserito backup parametri ass per sistemare case dove la copia 
                ' dell'elemento determinava cambiamenti dei valori di lunghezza/altezza del pannello
                Dim bkParam As New BackupParams(m_objAssElements)
                ' The assembly parameters are saved before the child is added and are restored
                ' only after the flip and mirror steps, so any change to panel values made while
                ' inserting is undone before the variables are written.
                bkParam.SaveInParameter(Nothing)

                ' ****************************
                Dim cShapeElemAss As ValvaVik.IZAssembly
                cShapeElemAss = m_cIZAssElements
                ' The base application is taken from the assembly only on first use and is then
                ' kept in the field for later calls.
                If (m_cIZBaseApp Is Nothing) Then m_cIZBaseApp = m_cIZAssElements.Application
                Dim cIZSetup As ValvaVik.IZBaseAppSetups
                cIZSetup = m_cIZBaseApp

                ' 24/09/2024
                cIZSetup.SilentMode = True

                ' 14/12/2022
                Dim sLibraryRoot As String = Utils.GetLibraryFolder()
                If sLibraryRoot.EndsWith("\") = False Then sLibraryRoot += "\"

                Dim sPath As String = sLibraryRoot + "Hardware\Models\"

                ' A configured folder that no longer holds the file is not fatal: the library is
                ' searched by file name and HWDir is rewritten relative to the models path.
                ' Example: a hit at <models>\Hinges\Sub\h.prt gives the directory
                ' <models>\Hinges\Sub\, the Replace strips <models>\ to leave Hinges\Sub\, and
                ' TrimEnd leaves Hinges\Sub.
                If Not My.Computer.FileSystem.FileExists(sPath + cHWConf.HWDir + "\" + cHWConf.HWFileName) Then
                    Dim sFullFileName As String = SearchFileInHWLibrary(sPath, cHWConf.HWFileName)
                    If sFullFileName <> "" Then
                        cHWConf.HWDir = (IO.Path.GetDirectoryName(sFullFileName) + "\").Replace(sPath, "").TrimEnd("\"c)
                    Else
                        ' When the search finds nothing, the method returns here, so nothing is
                        ' placed or drilled for this configuration.
                        Return
                    End If
                End If
                ' ***********************

                Dim objCHW As Object
                Dim cHWComp As ValvaVik.IZElement

                ' Every later path to the model (for attributes, the open document, the date and
                ' the directory variable) is built from the possibly rewritten HWDir.
                cHWComp = cShapeElemAss.AddChildFromExternalFile(sPath + cHWConf.HWDir + "\" + cHWConf.HWFileName, False)

                ' The new element is turned into a tree shape on the active page of the part's
                ' application, and its instance shape is the one that gets named and positioned
                ' later.
                objCHW = Utils.XformIZElementToTShape(m_objTShapePart.instanceshape.application.activepage, cHWComp)

                cShapeHW = objCHW.InstanceShape
                ' 11/04/2022
                ' Aggiunta attributi file
                AddFileAttributes(sPath + cHWConf.HWDir + "\" + cHWConf.HWFileName, cHWComp)

                ' 23/08/2022
                Try

                    ' Adding from an external file can leave that file open as a document, so it
                    ' is found by its full path and closed; the empty Catch keeps any failure here
                    ' from stopping placement. Debug.Print writes output only in debug builds.
                    Debug.Print(cHWComp.Application.GetOpenDocsCount())

                    Dim cIZDoc As ValvaVik.IZDoc
                    cIZDoc = cHWComp.Application.GetOpenDocByName(sPath + cHWConf.HWDir + "\" + cHWConf.HWFileName)
                    If Not (cIZDoc Is Nothing) Then
                        Dim sDocName As String = cIZDoc.Name
                        Debug.Print(sDocName)
                        cIZDoc.Close2(True)
                    End If

                Catch ex As Exception

                End Try

                ' 06/05/2022
                'When NormalReversed the top lower face is rotated by 180°
                If (m_iVersion = 17) Then

                    ' Under version 17 the flip happens only when the selected face index is
                    ' neither 0 nor 2, and no mirror is applied. Other versions flip on any
                    ' reversed normal and can mirror afterwards.
                    If (m_bNormalReversed = True) Then
                        ' 09/02/2022
                        ' Test Faccia su Top o Bottom
                        If ((m_iIdxSelectedFace <> 0) And (m_iIdxSelectedFace <> 2)) Then
                            Dim x As Double
                            Dim y As Double
                            Dim z As Double
                            Dim w As Double

                            ' The anchor rotation comes out as an axis x, y, z with angle w. It is
                            ' loaded into a matrix, the two 180-degree settings are made on it,
                            ' and the result is read back as an axis and angle and written to the
                            ' same anchor.
                            Utils.GetShapeAnchorRotation(cShapeHW, x, y, z, w)

                            Dim cVector As New ICAOCommon.ICVector4d

                            cVector.SetPosition(x, y, z)

                            Dim cRot As New ICAOCommon.ICMatrix4d

                            cRot.SetRotationAboutArbitraryAxis(cVector, w)

                            cRot.SetRotation(3, 180.0)
                            cRot.SetRotation(1, 180.0)

                            cRot.GetAxisAndAngle(x, y, z, w)

                            Utils.SetShapeAnchorRotation(cShapeHW, x, y, z, w)
                        End If

                    End If

                Else

                    ' The same anchor flip as in the version 17 branch, but without the face test.
                    If (m_bNormalReversed = True) Then
                        Dim x As Double
                        Dim y As Double
                        Dim z As Double
                        Dim w As Double

                        Utils.GetShapeAnchorRotation(cShapeHW, x, y, z, w)

                        Dim cVector As New ICAOCommon.ICVector4d

                        cVector.SetPosition(x, y, z)

                        Dim cRot As New ICAOCommon.ICMatrix4d

                        cRot.SetRotationAboutArbitraryAxis(cVector, w)

                        cRot.SetRotation(3, 180.0)
                        cRot.SetRotation(1, 180.0)

                        cRot.GetAxisAndAngle(x, y, z, w)

                        Utils.SetShapeAnchorRotation(cShapeHW, x, y, z, w)
                    End If

                    ' 26/01/2022
                    ' Evento di mirror del Component
                    If (m_bMirrorTheComponent = True) Then
                        ' The mirror argument depends only on whether the face is top or bottom.
                        If (m_bIsFaceTOPorBOTTOM = True) Then
                            cShapeHW.mirror(3)
                        Else
                            cShapeHW.mirror(1)
                        End If
                    End If

                End If

                ' 02/07/2022
                ' Restore dei parametri Assieme
                bkParam.RestoreParams(m_objAssElements)

                ' 31/05/2022 Include alcuni parametri WORKAROUND
                Dim VariableGroup As Object

                ' The shape's first variable component is reused when present and one is added
                ' otherwise, so repeated placements don't stack variable groups.
                If (cShapeHW.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0) Then
                    VariableGroup = cShapeHW.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                Else
                    VariableGroup = cShapeHW.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
                End If
                ' Slots 1, 2, 7 and 8 are written by name and slots 9 and 10 by number. Slot 10
                ' stores iConfigIndex, which ties this shape to its configuration.
                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent"

                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = "2021" 'AUDIT VERSION

                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = IO.Path.GetFileName(cHWConf.HWFileName)

                ' 20/11/2022
                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triName, 8).Value = cHWConf.HWDir

                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value = m_iTypeHardware 'AUDIT CATEGORY
                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = iConfigIndex

                ' 28/11/2022
                Dim fInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(sPath + cHWConf.HWDir + "\" + cHWConf.HWFileName)
                Dim strDateLib As String
                strDateLib = fInfo.LastWriteTimeUtc.ToString()

                ' The date goes into the assembly's first variable group, not the hardware
                ' shape's, so each fresh load overwrites slot 8 of that group.
                VariableGroup = m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                VariableGroup.Variable(DordaTra.EyeVariableComponentVariables.triName, 8).Value = strDateLib

                ' 14/12/2022
                cShapeHW.update()

                ' 23/05/2022
                ' *************************************

            Else

                ' iNumElm is treated as 1-based. With two linked shapes, iNumElm 2 takes index 1,
                ' while iNumElm 3 exceeds the count and falls through to creating a link.
                If Not (iNumElm > arLinkedShapes.Count) Then
                    cShapeHW = arLinkedShapes(iNumElm - 1)
                Else
                    ' The first linked shape is converted to a scene element and one link of it is
                    ' created with a new matrix. Unlink is then called on the source element, and
                    ' the link is wrapped as a tree shape on the assembly's active page.
                    Dim cIZElemHW As ValvaVik.IZElement = Utils.XformShapeToIZElement(arLinkedShapes(0))
                    Dim cSceneElemHW As ValvaVik.IZSceneElement = cIZElemHW
                    Dim cMatrix As New ValvaVik.ZMathMatrix
                    Dim arLinks As Array = cSceneElemHW.CreateLinks(1, cMatrix)
                    Dim cIZElemLink As ValvaVik.IZElement = arLinks(0)
                    Dim cSceneElemLink As ValvaVik.IZSceneElement = cIZElemLink
                    cSceneElemHW.Unlink()
                    Dim objLinkHW As Object = Utils.XformIZElementToTShape(m_objAssElements.application.activepage, cIZElemLink)
                    cShapeHW = objLinkHW.instanceshape
                End If

            End If


            ' From here on, the steps apply equally to a freshly loaded, reused or linked shape.
            If (Not cShapeHW Is Nothing) Then

                ' The name set here is what the name test above compares against on the next call
                ' for this configuration.
                cShapeHW.name = cHWConf.HWName
                ' 23/06/2023
                Utils.SetShapePosition(cShapeHW, dx, dy, dz)

                ' 04/02/2022
                ' Inserita assegnazione posizioni parametriche degli HW
                ' indicate nel foglio excel

                '  POSIZIONE PARAMETRICA
                '---------------------------------------------------------------
                'Funzione SOLO PER MULTICONFIG 16/03/2022
                ' 25/11/2022
                If m_bMultiConfig Then

                    ' Parametric positions are applied only in multi-configuration mode, and only
                    ' when the configuration holds a path.
                    Dim strConfig As String = cHWConf.PositionalParam
                    If (strConfig <> "") Then
                        If (strConfig.Contains("Parent\")) Then
                            ' One "Parent\" is added before each run of them, so a path
                            ' holding "Parent\Parent\" gets three levels. The extra level
                            ' is added because the fitting's parameter paths resolve one level
                            ' deeper than the configured path expects.
                            strConfig = System.Text.RegularExpressions.Regex.Replace(strConfig, "(?<!Parent\\)Parent\\", "Parent\Parent\")
                        End If

                        ' The possibly expanded path is passed with the shape to
                        ' SetHWParametricalPosition.
                        SetHWParametricalPosition(cShapeHW, strConfig)
                    End If

                End If

                '---------------------------------------------------------------

                Utils.SetShapeRotation(cShapeHW, 0, 0, 0, 0)

                ' The rotation is first zeroed and then set from the configured axis components
                ' and angle.
                Utils.SetShapeRotation(cShapeHW, cHWConf.RotationX, cHWConf.RotationY, cHWConf.RotationZ, cHWConf.AngleRotation)

                ' 07/11/2024
                Try
                    ' When any parent of the part is mirrored, the hardware's own position mirror
                    ' flag is set to 0. The empty Catch covers shapes that lack a position
                    ' component.
                    If (Utils.AreThereParentMirrored(m_objTShapePart.parent) <> 0) Then
                        Dim comp As Object
                        comp = cShapeHW.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
                        comp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).value = 0
                    End If
                Catch ex As Exception

                End Try

                ' Extra rotations are applied only for placement on a curved edge; flat edges and
                ' face placements keep the rotation set above.
                If (m_bPlacementOnEdge = True) Then

                    ' gestione bordi bombati
                    If (m_bPlacementOnCurvedEdge = True) Then

                        ' SELEZIONE LATO VERTICALE                      
                        'se il componente è sulla greca 
                        If m_iIdxSelectedFace = 1 Then 'LATERALE SINISTRA E DESTRA
                            ' 05/06/2023
                            'gestione faccia laterale compatta tipo
                            'Angolo
                            'Ellittica

                            If (m_iYHWDirectionRot = 1) Then
                                ' Angles in degrees are converted to radians by the factor pi/180,
                                ' so a dAngle of 30 turns the shape by about 0.5236 rad.
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, -90.0 * 0.01745329251994329577)
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -dAngle * 0.01745329251994329577)
                            Else
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, 90.0 * 0.01745329251994329577)
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -dAngle * 0.01745329251994329577)

                            End If

                            ' Caso coordinate Shape orientate con Y verso l'alto
                            If (m_iYHWDirectionRot = 1 And m_bClockWiseOrder = True And m_iXDirection = -1) Then

                                ' The three cases below reset the rotation and replace the default
                                ' pair. For direction 1, clockwise and X -1, the default -90 on X
                                ' and -dAngle on Y become +90 on X and +dAngle on Y. Direction 1,
                                ' counter-clockwise and X -1 matches none of the cases and keeps
                                ' the default.
                                Utils.SetShapeRotation(cShapeHW, 0, 0, 0, 0)

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, 90.0 * 0.01745329251994329577)

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, dAngle * 0.01745329251994329577)

                            End If

                            If (m_iYHWDirectionRot = 1 And m_bClockWiseOrder = False And m_iXDirection = 1) Then

                                Utils.SetShapeRotation(cShapeHW, 0, 0, 0, 0)

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, -90.0 * 0.01745329251994329577)

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, dAngle * 0.01745329251994329577)

                            End If

                            If (m_iYHWDirectionRot = 1 And m_bClockWiseOrder = True And m_iXDirection = 1) Then

                                Utils.SetShapeRotation(cShapeHW, 0, 0, 0, 0)
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, 90.0 * 0.01745329251994329577)
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -dAngle * 0.01745329251994329577)

                            End If

                            ' 04/06/2023
                        Else       'LATERALE su Davanti e dietro
                            ' 05/06/2023
                            'gestione faccia laterale compatta tipo
                            'Angolo
                            'Ellittica

                            'Coordinate Shape con Y verso l'alto

                            'orientamentoORARIO semidiametro a sinistra (direzione uscita greca verso sinistra)
                            If (m_iYHWDirectionRot = 1 And m_bClockWiseOrder = True And m_iXDirection = -1) Then

                                ' Only the Z angle differs between these cases. With a dAngle of
                                ' 30, the first two cases turn by 30, the third by 210 and the
                                ' fourth by -30. Every other combination, including direction -1
                                ' with counter-clockwise order, falls to the last branch at -210.
                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, dAngle * 0.01745329251994329577)

                                'orientamento ANTIORARIO semidiametro a sinistra (direzione uscita greca verso sinistra)
                            ElseIf (m_iYHWDirectionRot = 1 And m_bClockWiseOrder = False And m_iXDirection = -1) Then

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, dAngle * 0.01745329251994329577)

                                'orientamento ORARIO semidiametro a destra (direzione uscita greca verso sinistra)
                            ElseIf (m_iYHWDirectionRot = -1 And m_bClockWiseOrder = True And m_iXDirection = -1) Then

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, (dAngle + 180.0) * 0.01745329251994329577)

                                'orientamento ANTIORARIO semidiametro a destra (direzione uscita greca verso sinistra)
                            ElseIf (m_iYHWDirectionRot = 1 And m_bClockWiseOrder = False And m_iXDirection = 1) Then

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, -dAngle * 0.01745329251994329577)

                                'orientamento ORARIO semidiametro a destra (direzione uscita greca verso destra)
                            Else

                                cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, -(180.0 + dAngle) * 0.01745329251994329577)

                            End If
                        End If

                        ' end Test faccia verticale

                        ' generazione del modello 3d degli elementi di collegamento
                        Dim dRotX As Double = cHWConf.RotationX
                        Dim dRotZ As Double = cHWConf.RotationZ
                        Dim dRotY As Double = cHWConf.RotationY

                        ' The configured X, Y and Z rotations, in degrees, are applied again as
                        ' incremental turns on top of the edge rotations, in X, Y, Z order.
                        cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, dRotX * 0.01745329251994329577)
                        cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, dRotY * 0.01745329251994329577)
                        cShapeHW.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, dRotZ * 0.01745329251994329577)

                    End If

                End If

                ' 29/01/2024
                ApplyAutoParamToHW(cShapeHW)

            End If


            '***** 08/05/2023
            If bApplyDrill Then

                ' Drilling runs whenever bApplyDrill is set, whichever branch produced the shape.
                Debug.Print("**** START DRILL ***")

                '' ***** 15/02/2023 
                Dim dr As Drill = New Drill

                Dim cShapeParent As Object

                ' Drilling uses the hardware shape as found among the child shapes of the part's
                ' parent, together with the assembly's full system ID.
                cShapeParent = XFormShapeToTreeShape(m_objTShapePart.Parent.ChildShapes, cShapeHW)

                Dim sSystemName As String = GetShapeFullPathSystemID(m_objAssElements)
                Dim iRet = dr.ApplyDrills(m_objTShapePart, cShapeParent, sSystemName)

                Debug.Print("")
                Debug.Print("")

                ' 12/06/2023
                If (m_cLblHolesCount Is Nothing) = False Then
                    ' The hole count is cumulative: Val reads the number currently shown and adds
                    ' the drill's NumHoles to it, so successive placements keep raising the
                    ' label's total.
                    m_cLblHolesCount.Text = Val(m_cLblHolesCount.Text) + dr.NumHoles
                    m_cLblHolesCount.Refresh()
                End If


                ' ***************************

            End If

        End If
    End Sub


    ' 2101021
    ''' <summary>
    ''' Set automatically Length parameter in the HW component
    ''' </summary>
    ''' <param name="objHWShape"></param>
    ''' <remarks></remarks>
    Private Sub ApplyAutoParamToHW(ByVal objHWShape As Object)

        ' Eventualmente inserire anche Altezza del Pannello Parametro "AutoHWHeight"
        If (DoesParameterExist(objHWShape, "AutoHWLength")) Then

            ' This runs only when the shape has an AutoHWLength parameter. m_dblLX is compared
            ' exactly with the panel's length and height to choose which panel parameter the
            ' hardware length follows. With L 800, H 600 and m_dblLX 800, the path ends in
            ' Params\H; with m_dblLX 600, it ends in Params\L. Any other value leaves the
            ' parameter unset, and when L equals H the first branch wins.
            Dim dLP As Double = GetPanelValue_L(m_objTShapePart.instanceshape)
            Dim dHP As Double = GetPanelValue_H(m_objTShapePart.instanceshape)
            ' The reference path is built from the panel's system name, preceded by two Parent
            ' levels.
            Dim sSystemName As String = m_objTShapePart.instanceshape.systemname

            ' Top/Bottom
            If m_dblLX = dLP Then
                '' Path riferito al Case di componimento del HW
                Dim sRefPath As String = "Parent\Parent\" + sSystemName + "\Shape1\Params\H"

                ' The parameter name, the value 0 and the reference path are passed together. The
                ' other branch differs only in which panel parameter the path names.
                SetLengthParamInShape(objHWShape, "AutoHWLength", 0, sRefPath)

                ' Left Right
            ElseIf m_dblLX = dHP Then

                '' Path riferito al Case di componimento del HW
                Dim sRefPath As String = "Parent\Parent\" + sSystemName + "\Shape1\Params\L"

                SetLengthParamInShape(objHWShape, "AutoHWLength", 0, sRefPath)


            End If

        End If

    End Sub
    ' end 20210121

    ' FINE 24-11-2021

End Class
