Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GalleDex.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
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
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _01_Reload_3D_HW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("01 Reload 3D HW", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _01a_Reload_3D_HW_All() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("01a Reload 3D HW All", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property accept_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("accept_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cancel_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property database_server() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_server", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_close", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property hourglass() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("hourglass", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ICS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ICS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LibModel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LibModel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Library_book() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Library_book", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Library_ok() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Library_ok", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NewFolder() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewFolder", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property o_s_003() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("o_s 003", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OKEWL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OKEWL", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OpenModel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenModel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PlaceInScene() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PlaceInScene", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Delete library item?.
        '''</summary>
        Friend ReadOnly Property SN_DELETE_ELEMENT() As String
            Get
                Return ResourceManager.GetString("SN_DELETE_ELEMENT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File already exists..
        '''</summary>
        Friend ReadOnly Property SN_FILEEXIST() As String
            Get
                Return ResourceManager.GetString("SN_FILEEXIST", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Date Access:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_DATEACCESS() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_DATEACCESS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Date Creation:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_DATECREATION() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_DATECREATION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Date Modification:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_DATEMODIFICATION() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_DATEMODIFICATION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Name:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_FILENAME() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_FILENAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Size:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_FILESIZE() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_FILESIZE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Type:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_FILETYPE() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_FILETYPE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Type ICS.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_FILETYPEICS() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_FILETYPEICS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Folder Name:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_FOLDERNAME() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_FOLDERNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Last Modified Date:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_LASTMODIFIEDDATE() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_LASTMODIFIEDDATE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Path:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_PATH() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_PATH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Size:.
        '''</summary>
        Friend ReadOnly Property SN_FILEINFO_SIZE() As String
            Get
                Return ResourceManager.GetString("SN_FILEINFO_SIZE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Doors.
        '''</summary>
        Friend ReadOnly Property SN_LIB_DOORS() As String
            Get
                Return ResourceManager.GetString("SN_LIB_DOORS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Drawer Bodies.
        '''</summary>
        Friend ReadOnly Property SN_LIB_DRAWER_BODIES() As String
            Get
                Return ResourceManager.GetString("SN_LIB_DRAWER_BODIES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Drawer Frontals.
        '''</summary>
        Friend ReadOnly Property SN_LIB_DRAWER_FRONTALS() As String
            Get
                Return ResourceManager.GetString("SN_LIB_DRAWER_FRONTALS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Drawers.
        '''</summary>
        Friend ReadOnly Property SN_LIB_DRAWERS() As String
            Get
                Return ResourceManager.GetString("SN_LIB_DRAWERS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Hardware.
        '''</summary>
        Friend ReadOnly Property SN_LIB_HARDWARE() As String
            Get
                Return ResourceManager.GetString("SN_LIB_HARDWARE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Panels.
        '''</summary>
        Friend ReadOnly Property SN_LIB_PANELS() As String
            Get
                Return ResourceManager.GetString("SN_LIB_PANELS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a New Folder Name.
        '''</summary>
        Friend ReadOnly Property SN_NEWFOLDER() As String
            Get
                Return ResourceManager.GetString("SN_NEWFOLDER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a OKEWL.
        '''</summary>
        Friend ReadOnly Property SN_OIKEMALIB() As String
            Get
                Return ResourceManager.GetString("SN_OIKEMALIB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File Information.
        '''</summary>
        Friend ReadOnly Property SN_TAB_FILEINFO() As String
            Get
                Return ResourceManager.GetString("SN_TAB_FILEINFO", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
