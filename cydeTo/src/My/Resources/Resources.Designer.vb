Option Strict On
Option Explicit On


Namespace My.Resources
    
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Friend Module Resources
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '<summary>
    '  Devuelve la instancia de ResourceManager almacenada en caché usada por esta clase.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("cydeTo.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Reemplaza la propiedad CurrentUICulture del subproceso actual para todas las
    '  búsquedas de recursos mediante esta clase de recursos fuertemente tipados.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend ReadOnly Property loading30x30() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("loading30x30", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property WELLAVIO32() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("WELLAVIO32", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend ReadOnly Property WELLAVIO32_NOTCONNECTED() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("WELLAVIO32_NOTCONNECTED", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend ReadOnly Property PURENET32() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("PURENET32", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend ReadOnly Property PURENET32_NOTCONNECTED() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("PURENET32_NOTCONNECTED", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend ReadOnly Property SETUP16() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("SETUP16", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend ReadOnly Property SETUP32() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("SETUP32", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend ReadOnly Property tempajax_loader() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("tempajax_loader", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Module
End Namespace
