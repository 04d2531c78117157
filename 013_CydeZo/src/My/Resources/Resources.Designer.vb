Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CydeZo.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property assembly_cabinet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("assembly_cabinet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BOMExcel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BOMExcel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CheckCabinet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckCabinet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DrawersBom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DrawersBom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property hourglass() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("hourglass", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property HWL_object() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HWL_object", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property I001() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I001", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property I003() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I003", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property I00A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I00A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property I012() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I012", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property I013() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I013", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property I014() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I014", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property iclogored() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iclogored", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property lock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lock", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lock24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lock24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property numeri() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("numeri", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property numeri16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("numeri16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property panel_cover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panel_cover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property panelferramenta() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("panelferramenta", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property QNest() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QNest", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property QPlan() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QPlan", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RowGrid() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RowGrid", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Settings() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Settings", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPEASS() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPEASS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPECAB() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPECAB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPECURVED() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPECURVED", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPEGENERIC() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPEGENERIC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPEHW() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPEHW", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPEMOULDING() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPEMOULDING", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPEPANEL() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPEPANEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SM_BOM_TYPEPART() As String
            Get
                Return ResourceManager.GetString("SM_BOM_TYPEPART", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_ALL() As String
            Get
                Return ResourceManager.GetString("SN_ALL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_CODE() As String
            Get
                Return ResourceManager.GetString("SN_BOM_CODE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_DESCR() As String
            Get
                Return ResourceManager.GetString("SN_BOM_DESCR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_DIMENSION() As String
            Get
                Return ResourceManager.GetString("SN_BOM_DIMENSION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_MAT() As String
            Get
                Return ResourceManager.GetString("SN_BOM_MAT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_MATTYPE() As String
            Get
                Return ResourceManager.GetString("SN_BOM_MATTYPE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_NAME() As String
            Get
                Return ResourceManager.GetString("SN_BOM_NAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_NOTES() As String
            Get
                Return ResourceManager.GetString("SN_BOM_NOTES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_PRICE() As String
            Get
                Return ResourceManager.GetString("SN_BOM_PRICE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_QTY() As String
            Get
                Return ResourceManager.GetString("SN_BOM_QTY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_TYPE() As String
            Get
                Return ResourceManager.GetString("SN_BOM_TYPE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_UM() As String
            Get
                Return ResourceManager.GetString("SN_BOM_UM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_UM0() As String
            Get
                Return ResourceManager.GetString("SN_BOM_UM0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_UM1() As String
            Get
                Return ResourceManager.GetString("SN_BOM_UM1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOM_UM2() As String
            Get
                Return ResourceManager.GetString("SN_BOM_UM2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOMEXPORTED() As String
            Get
                Return ResourceManager.GetString("SN_BOMEXPORTED", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BOMLEVEL() As String
            Get
                Return ResourceManager.GetString("SN_BOMLEVEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_BORDER() As String
            Get
                Return ResourceManager.GetString("SN_BORDER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_COUNTAUTO() As String
            Get
                Return ResourceManager.GetString("SN_COUNTAUTO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_COVER() As String
            Get
                Return ResourceManager.GetString("SN_COVER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_DATA() As String
            Get
                Return ResourceManager.GetString("SN_DATA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_DRAWER_ELMS() As String
            Get
                Return ResourceManager.GetString("SN_DRAWER_ELMS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_CAB_SHEETNAME() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_CAB_SHEETNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_CABINET() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_CABINET", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_COMPONENT() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_COMPONENT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_DOOR() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_DOOR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_DRAWER() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_DRAWER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_HW() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_HW", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_HW_SHEETNAME() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_HW_SHEETNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_NOCABINET() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_NOCABINET", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_PANEL() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_PANEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_PANEL_C() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_PANEL_C", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_PANEL_G() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_PANEL_G", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_SERVICE() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_SERVICE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_EXCEL_TOP() As String
            Get
                Return ResourceManager.GetString("SN_EXCEL_TOP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_FRONTAL_ELMS() As String
            Get
                Return ResourceManager.GetString("SN_FRONTAL_ELMS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_HARDWARE() As String
            Get
                Return ResourceManager.GetString("SN_HARDWARE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_MAT_BORDERS() As String
            Get
                Return ResourceManager.GetString("SN_MAT_BORDERS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_MAT_COVERS() As String
            Get
                Return ResourceManager.GetString("SN_MAT_COVERS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_MAT_PANELS() As String
            Get
                Return ResourceManager.GetString("SN_MAT_PANELS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_MATERIALGROUP() As String
            Get
                Return ResourceManager.GetString("SN_MATERIALGROUP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_PANEL() As String
            Get
                Return ResourceManager.GetString("SN_PANEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_PROPERTIES() As String
            Get
                Return ResourceManager.GetString("SN_PROPERTIES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_REMOVEMATERIAL() As String
            Get
                Return ResourceManager.GetString("SN_REMOVEMATERIAL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_STANDARD() As String
            Get
                Return ResourceManager.GetString("SN_STANDARD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_STRUCT_ELMS() As String
            Get
                Return ResourceManager.GetString("SN_STRUCT_ELMS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_AREA() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_AREA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER_PRICE1() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER_PRICE1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER_PRICE2() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER_PRICE2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER_SECTION() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER1() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER2() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER3() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDER4() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDER4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_BORDERPANEL_SECTION() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_BORDERPANEL_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_CABNAME() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_CABNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_CNT() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_CNT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_CODE() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_CODE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_DESCR() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_DESCR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_H() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_H", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_HL() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_HL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_L() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_L", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_LENGTH() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_LENGTH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_LL() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_LL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_MATERIAL() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_MATERIAL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_MATERIAL_SECTION() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_MATERIAL_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_PANEL() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_PANEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_PRICE() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_PRICE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_QTY() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_QTY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_S() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_S", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_TOLLH() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_TOLLH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_TOLLL() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_TOLLL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_TOTAL() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_TOTAL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_TOTALCAB() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_TOTALCAB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_TYPE() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_TYPE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TITLE_VENA() As String
            Get
                Return ResourceManager.GetString("SN_TITLE_VENA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_assem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_assem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_base() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_base", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_fianco() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_fianco", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_generic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_generic", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_Moulding() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_Moulding", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_PROActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_PROActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_schiena() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_schiena", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_shelf() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree shelf", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_top_inc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_top_inc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property unlock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("unlock", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property UnLock24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UnLock24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
