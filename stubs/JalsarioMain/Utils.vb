' Stand-in for JalsarioMain.Utils, the maker's shared helper module that the add-ins call (as
' Utils.X, or unqualified with JalsarioMain imported). This file: folders and settings. The
' settings live in the current user's registry under Software\Prirevo\JalsarioEng, one subkey per
' section; the folders come from the values ApplDir and LibDir there.
' Other parts of the module: Utils.Scene.vb (tree shapes and elements), Utils.Shapes.vb (shape
' kinds, panels, cabinets), Utils.Position.vb (positions, rotations, expressions, sizebox,
' geometry), Utils.Markers.vb (marker shapes).
Imports Microsoft.Win32

Public Module Utils

    Private Const REG_ROOT As String = "Software\Prirevo\JalsarioEng"
    Private Const SEC_QCAM As String = "QCAM"
    Private Const SEC_BOM As String = "BOM"
    Private Const SEC_HW As String = "Hardware"

    Private m_bUpdateHWDialogActive As Boolean

#Region "Folders"

    ''' <summary>The application folder (holds the licence files and bin\), ending with a separator.</summary>
    Public Function GetAppFolder() As String
        Dim strFolder As String = GetSettingValue("", "ApplDir", "")
        If strFolder = "" Then
            strFolder = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        End If
        Return WithSeparator(strFolder)
    End Function

    ''' <summary>The library root (Hardware\, Panels\, Cabinets\, Doors\, Drawers\ …), ending with a separator.</summary>
    Public Function GetLibraryFolder() As String
        Dim strFolder As String = GetSettingValue("", "LibDir", "")
        If strFolder = "" Then strFolder = GetAppFolder() & "Library"
        Return WithSeparator(strFolder)
    End Function

    ''' <summary>The panel library (materials, covers, borders, price lists).</summary>
    Public Function GetPanelFolder() As String
        Return GetLibraryFolder() & "Panels\"
    End Function

    ''' <summary>The cabinet library (Excel seed files of the BOM exports).</summary>
    Public Function GetCabinetFolder() As String
        Return GetLibraryFolder() & "Cabinets\"
    End Function

    ''' <summary>Name and version of the installed product (value NameVersion), "" when unknown.</summary>
    Public Function GetNameVersion() As String
        Return GetSettingValue("", "NameVersion", "")
    End Function

    Private Function WithSeparator(ByVal strFolder As String) As String
        If strFolder.EndsWith("\") OrElse strFolder.EndsWith("/") Then Return strFolder
        Return strFolder & "\"
    End Function

#End Region

#Region "Language and host"

    ''' <summary>Sets the user-interface culture of this thread to the language chosen in the settings (value Language).</summary>
    Public Sub setActiveLanguage()
        Dim strLanguage As String = GetSettingValue("", "Language", "")
        If strLanguage = "" Then Return
        Try
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLanguage)
        Catch ex As System.Globalization.CultureNotFoundException
        End Try
    End Sub

    ''' <summary>True when the host application is the Compose edition (its product value names it).</summary>
    Public Function IsRunningOnICCompose(ByVal objApplication As Object) As Boolean
        Try
            Return CStr(objApplication.value).ToUpper.Contains("COMPOSE")
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "CAM export settings"

    Public Function GetQCAMExportFolder() As String
        Return GetSettingValue(SEC_QCAM, "ExportFolder", "")
    End Function

    Public Sub SetQCAMExportFolder(ByVal strFolder As String)
        SaveSettingValue(SEC_QCAM, "ExportFolder", strFolder)
    End Sub

    Public Function GetQCAMExportImageFolder() As String
        Return GetSettingValue(SEC_QCAM, "ExportImageFolder", "")
    End Function

    Public Sub SetQCAMExportImageFolder(ByVal strFolder As String)
        SaveSettingValue(SEC_QCAM, "ExportImageFolder", strFolder)
    End Sub

    Public Function GetQCAMEraseFolderBeforeToExport() As Boolean
        Return GetSettingBool(SEC_QCAM, "EraseFolderBeforeToExport", False)
    End Function

    Public Sub SetQCAMEraseFolderBeforeToExport(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "EraseFolderBeforeToExport", bValue)
    End Sub

    ''' <summary>0 = flat, 1 = folders by element path, 2 = folders by cabinet.</summary>
    Public Function GetQCAMExportStructureFolder() As Integer
        Return GetSettingInt(SEC_QCAM, "ExportStructureFolder", 0)
    End Function

    Public Sub SetQCAMExportStructureFolder(ByVal iValue As Integer)
        SaveSettingValue(SEC_QCAM, "ExportStructureFolder", iValue)
    End Sub

    Public Function GetQCAMFileNameAsCodePart() As Boolean
        Return GetSettingBool(SEC_QCAM, "FileNameAsCodePart", False)
    End Function

    Public Sub SetQCAMFileNameAsCodePart(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "FileNameAsCodePart", bValue)
    End Sub

    ''' <summary>Path of the CAM program started after an export, "" when none is set.</summary>
    Public Function GetQCAMCommand() As String
        Return GetSettingValue(SEC_QCAM, "Command", "")
    End Function

    Public Function GetOperationForFloatingFeatures() As Integer
        Return GetSettingInt(SEC_QCAM, "OperationForFloatingFeatures", 0)
    End Function

    Public Sub SetOperationForFloatingFeatures(ByVal iValue As Integer)
        SaveSettingValue(SEC_QCAM, "OperationForFloatingFeatures", iValue)
    End Sub

    Public Function GetBsplineStrokeFactor() As Double
        Return GetSettingDouble(SEC_QCAM, "BsplineStrokeFactor", 1.0)
    End Function

    Public Sub SetBsplineStrokeFactor(ByVal dValue As Double)
        SaveSettingValue(SEC_QCAM, "BsplineStrokeFactor", dValue)
    End Sub

    Public Function IsOKToExportACIS() As Boolean
        Return GetSettingBool(SEC_QCAM, "ExportACIS", False)
    End Function

    Public Sub SetOKToExportACIS(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "ExportACIS", bValue)
    End Sub

    Public Function IsOKToExportParasolid() As Boolean
        Return GetSettingBool(SEC_QCAM, "ExportParasolid", False)
    End Function

    Public Sub SetOKToExportParasolid(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "ExportParasolid", bValue)
    End Sub

    Public Function IsOKToExportIGES() As Boolean
        Return GetSettingBool(SEC_QCAM, "ExportIGES", False)
    End Function

    Public Sub SetOKToExportIGES(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "ExportIGES", bValue)
    End Sub

    Public Function IsOKToExportSTEP() As Boolean
        Return GetSettingBool(SEC_QCAM, "ExportSTEP", False)
    End Function

    Public Sub SetOKToExportSTEP(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "ExportSTEP", bValue)
    End Sub

    Public Function IsOKToExportImageFile() As Boolean
        Return GetSettingBool(SEC_QCAM, "ExportImageFile", False)
    End Function

    Public Sub SetOKToExportImageFile(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "ExportImageFile", bValue)
    End Sub

    Public Function IsOKToExportInAssemblyImageFile() As Boolean
        Return GetSettingBool(SEC_QCAM, "ExportInAssemblyImageFile", False)
    End Function

    Public Sub SetOKToExportInAssemblyImageFile(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "ExportInAssemblyImageFile", bValue)
    End Sub

    Public Function IsOKToUpdateHWBefore() As Boolean
        Return GetSettingBool(SEC_QCAM, "UpdateHWBefore", False)
    End Function

    Public Sub SetOKToUpdateHWBefore(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "UpdateHWBefore", bValue)
    End Sub

    Public Function IsOKToUpdateHolesBefore() As Boolean
        Return GetSettingBool(SEC_QCAM, "UpdateHolesBefore", False)
    End Function

    Public Sub SetOKToUpdateHolesBefore(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "UpdateHolesBefore", bValue)
    End Sub

    Public Function IsMarkElementsActive() As Boolean
        Return GetSettingBool(SEC_QCAM, "MarkElementsOnExport", False)
    End Function

    Public Sub SetMarkElementsOnExport(ByVal bValue As Boolean)
        SaveSettingValue(SEC_QCAM, "MarkElementsOnExport", bValue)
    End Sub

#End Region

#Region "BOM and hardware settings"

    ''' <summary>True once the user chose not to see the BOM settings dialog again.</summary>
    Public Function GetCreateBOMDialogActive() As Boolean
        Return GetSettingBool(SEC_BOM, "CreateBOMDialogActive", False)
    End Function

    Public Sub SetCreateBOMDialogActive(ByVal bValue As Boolean)
        SaveSettingValue(SEC_BOM, "CreateBOMDialogActive", bValue)
    End Sub

    Public Function getExportFeatureDataStatus() As Boolean
        Return GetSettingBool(SEC_BOM, "ExportFeatureData", False)
    End Function

    Public Sub SetExportFeatureDataStatus(ByVal bValue As Boolean)
        SaveSettingValue(SEC_BOM, "ExportFeatureData", bValue)
    End Sub

    Public Function GetElaborateUnmarkedElementsSetting() As Boolean
        Return GetSettingInt(SEC_BOM, "ElaborateUnmarkedElements", 0) <> 0
    End Function

    Public Sub SetElaborateUnmarkedElementsSetting(ByVal iValue As Integer)
        SaveSettingValue(SEC_BOM, "ElaborateUnmarkedElements", iValue)
    End Sub

    ''' <summary>0 = hardware exported the old way (one line per component), 1 = grouped by assembly.</summary>
    Public Function GetBOMHWManagementMode() As Integer
        Return GetSettingInt(SEC_BOM, "HWManagementMode", 1)
    End Function

    ''' <summary>Marks whether the hardware update dialog is open (kept for this session only).</summary>
    Public Sub SetUpdateHWDialogActive(ByVal bValue As Boolean)
        m_bUpdateHWDialogActive = bValue
    End Sub

#End Region

#Region "Settings store"

    Private Function GetSettingValue(ByVal strSection As String, ByVal strName As String, ByVal strDefault As String) As String
        Dim strKey As String = REG_ROOT
        If strSection <> "" Then strKey &= "\" & strSection
        Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strKey)
            If regKey Is Nothing Then Return strDefault
            Dim objValue As Object = regKey.GetValue(strName)
            If objValue Is Nothing Then Return strDefault
            Return objValue.ToString
        End Using
    End Function

    Private Sub SaveSettingValue(ByVal strSection As String, ByVal strName As String, ByVal objValue As Object)
        Dim strKey As String = REG_ROOT
        If strSection <> "" Then strKey &= "\" & strSection
        Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strKey)
            regKey.SetValue(strName, Convert.ToString(objValue, System.Globalization.CultureInfo.InvariantCulture))
        End Using
    End Sub

    Private Function GetSettingBool(ByVal strSection As String, ByVal strName As String, ByVal bDefault As Boolean) As Boolean
        Dim bValue As Boolean
        If Boolean.TryParse(GetSettingValue(strSection, strName, ""), bValue) Then Return bValue
        Return bDefault
    End Function

    Private Function GetSettingInt(ByVal strSection As String, ByVal strName As String, ByVal iDefault As Integer) As Integer
        Dim iValue As Integer
        If Integer.TryParse(GetSettingValue(strSection, strName, ""), iValue) Then Return iValue
        Return iDefault
    End Function

    Private Function GetSettingDouble(ByVal strSection As String, ByVal strName As String, ByVal dDefault As Double) As Double
        Dim dValue As Double
        If Double.TryParse(GetSettingValue(strSection, strName, ""), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValue) Then Return dValue
        Return dDefault
    End Function

#End Region

End Module
