Option Strict On
Option Explicit On

Namespace My.Resources

    'Module de ressources fortement typé, comme le génère l'outil StronglyTypedResourceBuilder.
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ZENBENO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property beosperson() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("beosperson", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property email_pc003() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("email_pc003", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property go() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("go", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
