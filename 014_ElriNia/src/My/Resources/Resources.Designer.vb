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

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ElriNia.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _020_export_Qcam() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_020_export_Qcam", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property assembly_cabinet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("assembly_cabinet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iclogored() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iclogored", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property panelferramenta() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("panelferramenta", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property tree_assem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_assem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tree_base() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_base", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tree_fianco() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_fianco", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tree_generic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_generic", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tree_schiena() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_schiena", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tree_top_inc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_top_inc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SN_EXPORTFOLDER() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFOLDER", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
