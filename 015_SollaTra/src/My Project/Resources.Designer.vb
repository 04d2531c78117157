'------------------------------------------------------------------------------
' My.Resources of SollaTra: the strings and images the part reads (Resources.resx).
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SollaTra.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _01_Reload_3D_HW1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_01_Reload_3D_HW1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _01a_Reload_3D_HW_All() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_01a_Reload_3D_HW_All", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _02_view_ALL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_02_view_ALL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _03_view_HW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_03_view_HW", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _04_view_HOLE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_04_view_HOLE", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property accept() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("accept", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property accept_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("accept_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property add_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("add_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add_HWLibrary() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Add_HWLibrary", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property applay_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("applay_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property config_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("config_add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property config_del() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("config_del", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property config_info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("config_info", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property config_save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("config_save", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ConfigHWPanels() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ConfigHWPanels", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cross", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exclamation() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exclamation", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExportToExcelHW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExportToExcelHW", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_open", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hardware_book() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hardware_book", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hide() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hide", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property hourglass() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("hourglass", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HW_object() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HW_object", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HWL_object() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HWL_object", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HWL_object1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HWL_object1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Import_3D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Import_3D", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property info_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property information() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("information", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Library_ok() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Library_ok", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mirror() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mirror", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MirrorOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MirrorOff", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MirrorON() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MirrorON", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mode0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mode0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mode1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mode1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mode2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mode2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mode3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mode3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mode4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mode4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OKEWL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OKEWL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenHW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenHW", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property oppositeface() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("oppositeface", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property oppositeface_TIC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("oppositeface_TIC", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panelferramenta() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panelferramenta", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Params() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Params", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property preview_drill() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_drill", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property preview_drill_TIC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_drill_TIC", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property preview_hw() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_hw", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property preview_hw_TIC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_hw_TIC", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rotationX() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rotationX", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rotationY() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rotationY", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rotationZ() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rotationZ", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property row_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("row_add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property row_del() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("row_del", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save_as() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("save_as", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Show() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Show", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tree_base() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_base", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Triade() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Triade", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SN_ACTIONINFO_DRILLAFTER() As String
            Get
                Return ResourceManager.GetString("SN_ACTIONINFO_DRILLAFTER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_ACTIONINFO_FORCERELOADHW() As String
            Get
                Return ResourceManager.GetString("SN_ACTIONINFO_FORCERELOADHW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_ACTIONINFO_FORCEUPDATEHW() As String
            Get
                Return ResourceManager.GetString("SN_ACTIONINFO_FORCEUPDATEHW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_ACTIONINFO_UPDATEHW() As String
            Get
                Return ResourceManager.GetString("SN_ACTIONINFO_UPDATEHW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_ACTIONINFO_UPDATEHWBOM() As String
            Get
                Return ResourceManager.GetString("SN_ACTIONINFO_UPDATEHWBOM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_ALL() As String
            Get
                Return ResourceManager.GetString("SN_ALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_BADSELECTION_FORPLACEMENT() As String
            Get
                Return ResourceManager.GetString("SN_BADSELECTION_FORPLACEMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_CONF() As String
            Get
                Return ResourceManager.GetString("SN_CONF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_CONFIGURATIONFROMELEMENT() As String
            Get
                Return ResourceManager.GetString("SN_CONFIGURATIONFROMELEMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_CONFIRMDELETECONFIG() As String
            Get
                Return ResourceManager.GetString("SN_CONFIRMDELETECONFIG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_DELETE_ELEMENT() As String
            Get
                Return ResourceManager.GetString("SN_DELETE_ELEMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_ENDOFPANEL() As String
            Get
                Return ResourceManager.GetString("SN_ENDOFPANEL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FILEINFO_DATEACCESS() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_DATEACCESS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FILEINFO_DATECREATION() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_DATECREATION", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FILEINFO_DATEMODIFICATION() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_DATEMODIFICATION", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FILEINFO_FILENAME() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_FILENAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FILEINFO_PATH() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_PATH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FILEINFO_SIZE() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_SIZE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_FOLDER_IMPORTED() As String
            Get
                Return ResourceManager.GetString("SN_FOLDER_IMPORTED", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_HWNOPARAMS() As String
            Get
                Return ResourceManager.GetString("SN_HWNOPARAMS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_HWTYPE_COSMETIC() As String
            Get
                Return ResourceManager.GetString("SN_HWTYPE_COSMETIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_HWTYPE_STRUCTURAL() As String
            Get
                Return ResourceManager.GetString("SN_HWTYPE_STRUCTURAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_LIBHWSTANDARD() As String
            Get
                Return ResourceManager.GetString("SN_LIBHWSTANDARD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_MODE1() As String
            Get
                Return ResourceManager.GetString("SN_MODE1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_MODE2() As String
            Get
                Return ResourceManager.GetString("SN_MODE2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_MODE3() As String
            Get
                Return ResourceManager.GetString("SN_MODE3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_MODE4() As String
            Get
                Return ResourceManager.GetString("SN_MODE4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_MODE5() As String
            Get
                Return ResourceManager.GetString("SN_MODE5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Sn_NEWCONFIG() As String
            Get
                Return ResourceManager.GetString("Sn_NEWCONFIG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_NOCONFIG() As String
            Get
                Return ResourceManager.GetString("SN_NOCONFIG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_NOTES() As String
            Get
                Return ResourceManager.GetString("SN_NOTES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_OIKEMALIB() As String
            Get
                Return ResourceManager.GetString("SN_OIKEMALIB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_REMOVEHARDWARE() As String
            Get
                Return ResourceManager.GetString("SN_REMOVEHARDWARE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_REPLACE_HWCONFIG() As String
            Get
                Return ResourceManager.GetString("SN_REPLACE_HWCONFIG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_SETTINGNAME() As String
            Get
                Return ResourceManager.GetString("SN_SETTINGNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_TAB_FILEINFO() As String
            Get
                Return ResourceManager.GetString("SN_TAB_FILEINFO", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_TAB_SUMMARY() As String
            Get
                Return ResourceManager.GetString("SN_TAB_SUMMARY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_USERLIST() As String
            Get
                Return ResourceManager.GetString("SN_USERLIST", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_WRONGSELECTIONFORCOPY() As String
            Get
                Return ResourceManager.GetString("SN_WRONGSELECTIONFORCOPY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_WRONGSELECTIONFOREDIT() As String
            Get
                Return ResourceManager.GetString("SN_WRONGSELECTIONFOREDIT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SN_WRONGSELECTONFORCOPY1() As String
            Get
                Return ResourceManager.GetString("SN_WRONGSELECTONFORCOPY1", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
