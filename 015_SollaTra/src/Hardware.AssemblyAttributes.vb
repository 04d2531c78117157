' Saves and restores the placement data of a hardware assembly as named attribute sets on a CAD
' element, using the partial class's fields as the shared state. The writer replaces the
' "SollaTra" set with the current placement fields. It then deletes the numbered "HWConfig_k" sets
' and writes one fresh set per entry of m_cConfigurations. The readers look up the same key names
' and split the same ";"-joined strings, so any key or field order changed on one side must be
' changed on the others. All attribute work runs under On Error Resume Next, so a failing call is
' skipped and the method carries on.
Imports System.Runtime.InteropServices
Imports ICAD
Imports ICADApi = interop.ValvaVik
Imports ICADSharedGlobals
Imports CydeZo
Imports GARDENIACollision
Imports GARDENIAObjectExtract
Imports GARDENIASupport

Imports GRAPE = devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry

Imports System.Drawing
Imports GARDENIAPannello
Imports GARDENIADrill
Imports OKEHWBOM
Imports GARDENIAProcessHW
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.UI.Interaction
Imports Infragistics.Documents
Imports Infragistics.Documents.Excel
Imports ICADSharedData
Imports CXO = ICAOCommon
Imports System.Security.Cryptography

Partial Public Class Hardware

#Region "Property Variables" 'nuova gestione hardware

    ' indice della faccia sulla quale è posizionato un componente
    ' indice del vertice del componente rispetto al quale sono rilevate le coordinate locali

    'Posizionamento su spigolo

    'Posizionamento su edge curvo

    ' offset dal bordo della faccia dello spigolo/elemento selezionato

    ' spostamenti in x ed y del componente rispetto all'origine degli spostamenti 

    ' punto di origine della faccia sulla quale è posizionato un componente 

#End Region

#Region "Property Routines"
#End Region

#Region "Private Support Routines"

#Region "Setting geometry and component parameters"

    ''' <summary>
    ''' Callers must pass a non-Nothing element that is an assembly, because the cast and the two
    ''' BOM calls run before error trapping starts and would raise to the caller.
    ''' </summary>
    Private Sub SetAttributesToHWAssembly(cIZelem As ICADApi.IZElement)

        Dim iElemAtMgr As ICADApi.IZAttributeMgr
        Dim iAtSet As ICADApi.IZAttributeSet
        Dim sString As String

        Dim hwAssy As ICADApi.IZAssembly = DirectCast(cIZelem, ICADApi.IZAssembly)

        ' The BOM flag comes from m_bAddToBOM, which GetAttributesFromHWAssembly fills from the
        ' same property, so a write after a read keeps the element's BOM state.
        hwAssy.IncludedInBOM = m_bAddToBOM
        hwAssy.SetExpansionStateInBOM(True, True)

        ' From here a failing call only skips its own statement, so a partial write reports no
        ' error to the caller.
        On Error Resume Next

        If Not cIZelem Is Nothing Then

            iElemAtMgr = cIZelem.AttributeMgr

            ' Any existing set is removed so that the new set holds only the keys written below,
            ' with no stale leftovers.
            iAtSet = iElemAtMgr.GetAttributeSet("SollaTra")

            If iAtSet IsNot Nothing Then
                iAtSet = Nothing
                iElemAtMgr.RemoveAttributeSet("SollaTra")
            End If

            ' Discards the error raised by the lookup or removal when no earlier set exists, so
            ' later checks of Err start clean.
            Err.Clear()

            iAtSet = iElemAtMgr.CreateAttributeSet("SollaTra")

            If iAtSet IsNot Nothing Then

                ' Version is stored so that readers can apply fix-ups for older data;
                ' GetAttributesFromHWAssembly adjusts HWDir when Version is 18 or lower.
                iAtSet.Add("Version", m_iVersion, False)
                iAtSet.Add("IDPart", m_lIDPart, False)

                iAtSet.Add("IDFace", m_iIdxSelectedFace, False)
                iAtSet.Add("IDVertex", m_iIdxSelectedVertex, False)

                iAtSet.Add("AxDirection", m_iAxPlacementDir, False)

                iAtSet.Add("FeaturesIdx", m_iFeaturesIdx, False)

                iAtSet.Add("IDEdge", m_iIdxSelectedEdge, False)

                iAtSet.Add("PlacementOnEdge", m_bPlacementOnEdge, False)
                iAtSet.Add("PlacementOnCurvedEdge", m_bPlacementOnCurvedEdge, False)
                iAtSet.Add("BorderOffset", m_dOffset, False)

                iAtSet.Add("NormalReversed", m_bNormalReversed, False)

                iAtSet.Add("HWElementMirrored", m_bMirrorTheComponent, False)

                ' Rounded to 4 decimals and joined with ";", e.g. (12.34567, 0, 5) becomes
                ' "12.3457;0;5"; the readers in this class never read PosVertex back.
                sString = Math.Round(m_cFaceOriginPoint.X, 4) & ";" &
                                Math.Round(m_cFaceOriginPoint.Y, 4) & ";" &
                                Math.Round(m_cFaceOriginPoint.Z, 4)
                'old 3 values
                iAtSet.Add("PosVertex", sString, False)

                ' Unrounded and formatted with the current culture, so the decimal separator may
                ' be a comma; the readers turn "," into "." before calling Val.
                sString = CStr(m_dblLocalX) & ";" &
                          CStr(m_dblLocalY) & ";" &
                          CStr(m_dblLocalZ)
                iAtSet.Add("PosLocal", sString, False)

                ' Only two values are stored here, and no reader in this class reads DimLocal.
                sString = CStr(m_dblLX) & ";" &
                          CStr(m_dblLY)
                iAtSet.Add("DimLocal", sString, False)

            End If

            Dim cComp As HWConfiguration

            ' Deletes HWConfig_0, HWConfig_1, … up to the first missing index, at most 101 sets.
            ' Without this, a write with fewer configurations would leave old higher-numbered sets
            ' that the readers would load. With sets 0, 1 and 3 present, only 0 and 1 are removed.
            For k As Integer = 0 To 100
                iAtSet = Nothing
                iAtSet = iElemAtMgr.GetAttributeSet("HWConfig_" & k)
                If iAtSet IsNot Nothing Then
                    iElemAtMgr.RemoveAttributeSet("HWConfig_" & k)
                Else
                    Exit For
                End If
            Next

            ' Indices are contiguous from 0 in list order, which the readers need because they
            ' stop at the first missing index; an empty list writes no set.
            For k As Integer = 0 To m_cConfigurations.Count - 1

                cComp = m_cConfigurations(k)

                iAtSet = iElemAtMgr.CreateAttributeSet("HWConfig_" & k)

                If iAtSet IsNot Nothing Then
                    iAtSet.Add("Thickness", cComp.Thickness, False)
                    iAtSet.Add("Length", cComp.Length, False)

                    iAtSet.Add("Mode", cComp.Mode, False)
                    iAtSet.Add("Step", cComp.StepDist, False)
                    iAtSet.Add("DStart", cComp.StartDistance, False)
                    iAtSet.Add("DEnd", cComp.EndDistance, False)
                    ' From here the Add calls leave out the third argument and use the API's
                    ' default for it.
                    iAtSet.Add("Elements", cComp.Elements)
                    iAtSet.Add("Optimized", cComp.Optimized)

                    iAtSet.Add("PositionalParam", cComp.PositionalParam)
                    iAtSet.Add("OffsetFromCenter", cComp.OffsetFromCenter)

                    ' Stored as "RotationX;RotationY;RotationZ;AngleRotation"; the readers take
                    ' parts 0 to 3 in this order.
                    sString = CStr(cComp.RotationX) & ";" &
                              CStr(cComp.RotationY) & ";" &
                              CStr(cComp.RotationZ) & ";" &
                              CStr(cComp.AngleRotation)
                    iAtSet.Add("VecAngleRotation", sString)

                    iAtSet.Add("CompName", cComp.HWName)
                    iAtSet.Add("FileName", cComp.HWFileName)
                    iAtSet.Add("LibDirName", cComp.HWDir)
                    iAtSet.Add("LibName", cComp.HWLib)
                    iAtSet.Add("NotInGrid", cComp.NotInGrid)
                    iAtSet.Add("ZPosition", cComp.ZPosition)
                End If
            Next

        End If

        ' Error trapping ends here, so an error inside SetPositionParameters reaches the caller.
        On Error GoTo 0

        SetPositionParameters()

    End Sub

    ''' <summary>
    ''' Returns True only if at least one HWConfig set was read. A SollaTra set alone gives
    ''' False. When reading an attribute raises an error, that assignment is skipped and the
    ''' field keeps its previous value.
    ''' </summary>
    Private Function GetAttributesFromHWAssembly(cIZelem As ICADApi.IZElement) As Boolean

        Dim iElemAtMgr As ICADApi.IZAttributeMgr
        Dim iAtSet As ICADApi.IZAttributeSet
        Dim sValue As String

        Dim hwAssy As ICADApi.IZAssembly = DirectCast(cIZelem, ICADApi.IZAssembly)

        ' Read before error trapping starts, so a Nothing or non-assembly element raises to the
        ' caller here, before the Nothing check below.
        m_bAddToBOM = hwAssy.IncludedInBOM

        GetAttributesFromHWAssembly = False

        On Error Resume Next

        If cIZelem IsNot Nothing Then

            iElemAtMgr = cIZelem.AttributeMgr

            iAtSet = iElemAtMgr.GetAttributeSet("SollaTra")

            If iAtSet IsNot Nothing Then

                ' Each value is converted to the field's type on assignment; if the conversion
                ' fails, the statement is skipped.
                m_iVersion = GetAttributeValue(iAtSet, "Version")
                m_lIDPart = GetAttributeValue(iAtSet, "IDPart")

                m_iIdxSelectedFace = GetAttributeValue(iAtSet, "IDFace")
                m_iIdxSelectedVertex = GetAttributeValue(iAtSet, "IDVertex")

                m_iAxPlacementDir = GetAttributeValue(iAtSet, "AxDirection")

                m_iFeaturesIdx = GetAttributeValue(iAtSet, "FeaturesIdx")

                m_iIdxSelectedEdge = GetAttributeValue(iAtSet, "IDEdge")

                m_bPlacementOnEdge = GetAttributeValue(iAtSet, "PlacementOnEdge")
                m_bPlacementOnCurvedEdge = GetAttributeValue(iAtSet, "PlacementOnCurvedEdge")
                m_dOffset = GetAttributeValue(iAtSet, "BorderOffset")

                m_bNormalReversed = GetAttributeValue(iAtSet, "NormalReversed")

                m_bMirrorTheComponent = GetAttributeValue(iAtSet, "HWElementMirrored")

                sValue = GetAttributeValue(iAtSet, "PosLocal")
                ' Val parses only "." as the decimal separator, so commas are swapped first:
                ' "12,5;3" gives X = 12.5, Y = 3 and Z = 0. A string with no ";" makes values(1)
                ' fail, which leaves Y unchanged.
                Dim values() As String = Split(sValue, ";")

                m_dblLocalX = Val(values(0).Replace(",", "."))
                m_dblLocalY = Val(values(1).Replace(",", "."))
                ' Z defaults to 0 for two-part strings; it is read only when a third part exists.
                m_dblLocalZ = 0

                If (values.Length > 2) Then
                    m_dblLocalZ = Val(values(2).Replace(",", "."))
                End If

                ' The list is cleared only when the SollaTra set exists; otherwise the previous
                ' list stays.
                m_cConfigurations.Clear()

                Dim iCount As Integer = 0
                ' Reads HWConfig_0, HWConfig_1, … until the first missing index, with no upper
                ' bound, which matches the writer's contiguous numbering.
                Do
                    iAtSet = Nothing
                    iAtSet = iElemAtMgr.GetAttributeSet("HWConfig_" & iCount)
                    If iAtSet IsNot Nothing Then
                        Dim newCmpCfg As New HWConfiguration

                        newCmpCfg.Thickness = GetAttributeValue(iAtSet, "Thickness")
                        newCmpCfg.Length = GetAttributeValue(iAtSet, "Length")

                        newCmpCfg.Mode = GetAttributeValue(iAtSet, "Mode")
                        newCmpCfg.StepDist = GetAttributeValue(iAtSet, "Step")
                        newCmpCfg.StartDistance = GetAttributeValue(iAtSet, "DStart")
                        newCmpCfg.EndDistance = GetAttributeValue(iAtSet, "DEnd")

                        newCmpCfg.Elements = GetAttributeValue(iAtSet, "Elements")
                        newCmpCfg.Optimized = GetAttributeValue(iAtSet, "Optimized")

                        newCmpCfg.PositionalParam = GetAttributeValue(iAtSet, "PositionalParam")
                        newCmpCfg.OffsetFromCenter = GetAttributeValue(iAtSet, "OffsetFromCenter")

                        ' A string with fewer than four parts makes the missing rotation
                        ' assignments fail, and those properties keep the HWConfiguration
                        ' defaults.
                        sValue = GetAttributeValue(iAtSet, "VecAngleRotation")
                        values = Split(sValue, ";")

                        newCmpCfg.RotationX = Val(values(0).Replace(",", "."))
                        newCmpCfg.RotationY = Val(values(1).Replace(",", "."))
                        newCmpCfg.RotationZ = Val(values(2).Replace(",", "."))
                        newCmpCfg.AngleRotation = Val(values(3).Replace(",", "."))

                        newCmpCfg.HWName = GetAttributeValue(iAtSet, "CompName")

                        newCmpCfg.HWFileName = GetAttributeValue(iAtSet, "FileName")
                        newCmpCfg.HWDir = GetAttributeValue(iAtSet, "LibDirName")
                        newCmpCfg.HWLib = GetAttributeValue(iAtSet, "LibName")

                        newCmpCfg.NotInGrid = GetAttributeValue(iAtSet, "NotInGrid")
                        newCmpCfg.ZPosition = GetAttributeValue(iAtSet, "ZPosition")

                        ' Only for data with Version 18 or lower, a library folder stored as
                        ' exactly "Hardware\" becomes an empty string; any other value is kept.
                        If (m_iVersion <= 18) Then
                            If newCmpCfg.HWDir = "Hardware\" Then
                                newCmpCfg.HWDir = ""
                            End If
                        End If

                        ' Set for each configuration read, so one readable HWConfig set is enough
                        ' for a True result.
                        GetAttributesFromHWAssembly = True

                        m_cConfigurations.Add(newCmpCfg)

                        iCount = iCount + 1
                    Else
                        Exit Do
                    End If
                Loop

            End If

            ' This is called whether or not the SollaTra set was found, still under error
            ' trapping.
            Call GetPositionParameters()

        End If

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Reloads only the local position and the configuration list; other placement fields, the BOM
    ''' flag and the position parameters stay as they are. There is no cast and no legacy HWDir
    ''' fix-up. A Nothing element returns False.
    ''' </summary>
    Private Function GetConfigurationsFromHWAssembly(cIZelem As ICADApi.IZElement) As Boolean

        Dim iElemAtMgr As ICADApi.IZAttributeMgr
        Dim iAtSet As ICADApi.IZAttributeSet
        Dim sValue As String

        GetConfigurationsFromHWAssembly = False

        On Error Resume Next

        If cIZelem IsNot Nothing Then

            iElemAtMgr = cIZelem.AttributeMgr

            iAtSet = iElemAtMgr.GetAttributeSet("SollaTra")

            If iAtSet IsNot Nothing Then

                sValue = GetAttributeValue(iAtSet, "PosLocal")
                Dim values() As String = Split(sValue, ";")

                m_dblLocalX = Val(values(0).Replace(",", "."))
                m_dblLocalY = Val(values(1).Replace(",", "."))
                m_dblLocalZ = 0

                If (values.Length > 2) Then
                    m_dblLocalZ = Val(values(2).Replace(",", "."))
                End If

                ' The list is cleared only when the SollaTra set exists; otherwise the current
                ' configurations stay.
                m_cConfigurations.Clear()

                Dim iCount As Integer = 0
                Do
                    iAtSet = Nothing
                    ' Stops at the first missing index, so configurations after a gap in the
                    ' numbering are not loaded.
                    iAtSet = iElemAtMgr.GetAttributeSet("HWConfig_" & iCount)
                    If iAtSet IsNot Nothing Then
                        Dim newCmpCfg As New HWConfiguration

                        newCmpCfg.Thickness = GetAttributeValue(iAtSet, "Thickness")
                        newCmpCfg.Length = GetAttributeValue(iAtSet, "Length")

                        newCmpCfg.Mode = GetAttributeValue(iAtSet, "Mode")
                        newCmpCfg.StepDist = GetAttributeValue(iAtSet, "Step")
                        newCmpCfg.StartDistance = GetAttributeValue(iAtSet, "DStart")
                        newCmpCfg.EndDistance = GetAttributeValue(iAtSet, "DEnd")

                        newCmpCfg.Elements = GetAttributeValue(iAtSet, "Elements")
                        newCmpCfg.Optimized = GetAttributeValue(iAtSet, "Optimized")

                        newCmpCfg.PositionalParam = GetAttributeValue(iAtSet, "PositionalParam")
                        newCmpCfg.OffsetFromCenter = GetAttributeValue(iAtSet, "OffsetFromCenter")

                        sValue = GetAttributeValue(iAtSet, "VecAngleRotation")
                        values = Split(sValue, ";")

                        newCmpCfg.RotationX = Val(values(0).Replace(",", "."))
                        newCmpCfg.RotationY = Val(values(1).Replace(",", "."))
                        newCmpCfg.RotationZ = Val(values(2).Replace(",", "."))
                        newCmpCfg.AngleRotation = Val(values(3).Replace(",", "."))

                        newCmpCfg.HWName = GetAttributeValue(iAtSet, "CompName")

                        newCmpCfg.HWFileName = GetAttributeValue(iAtSet, "FileName")
                        newCmpCfg.HWDir = GetAttributeValue(iAtSet, "LibDirName")
                        newCmpCfg.HWLib = GetAttributeValue(iAtSet, "LibName")

                        newCmpCfg.NotInGrid = GetAttributeValue(iAtSet, "NotInGrid")
                        newCmpCfg.ZPosition = GetAttributeValue(iAtSet, "ZPosition")

                        ' True once any HWConfig set has been read, even if some of its values
                        ' failed to convert.
                        GetConfigurationsFromHWAssembly = True

                        m_cConfigurations.Add(newCmpCfg)

                        iCount = iCount + 1
                    Else
                        Exit Do
                    End If
                Loop

            End If

        End If

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Returns 0 when the element is Nothing, the SollaTra set is missing or the read fails,
    ''' because the function value is then never assigned.
    ''' </summary>
    Private Function GetAXDirectionFromHWAssembly(cIZelem As ICADApi.IZElement) As Integer

        Dim iElemAtMgr As ICADApi.IZAttributeMgr
        Dim iAtSet As ICADApi.IZAttributeSet

        On Error Resume Next

        If cIZelem IsNot Nothing Then

            iElemAtMgr = cIZelem.AttributeMgr

            iAtSet = iElemAtMgr.GetAttributeSet("SollaTra")

            If iAtSet IsNot Nothing Then
                ' Only returns the stored value and leaves m_iAxPlacementDir unchanged; a value
                ' that cannot be converted to Integer is skipped by the error trap, and the result
                ' stays 0.
                Return GetAttributeValue(iAtSet, "AxDirection")
            End If

        End If

        On Error GoTo 0

    End Function

#End Region

#End Region

#Region "Public Routines"


#End Region

End Class
