Option Strict On
Option Explicit On

Namespace My.Resources

    'Strongly-typed access to the images in Resources.resx (blank placeholders).
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("TranxTracker_v2._01.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property HelpImg00() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg00", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg01() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg01", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg02", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg03", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg04", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg05() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg05", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg06() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg06", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg07() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg07", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg08() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg08", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg10() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg10", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg12() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg12", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg13() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg13", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg20() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg20", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg23() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg23", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg30() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg30", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg40() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg40", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpImg50() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpImg50", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ddLogo2_w2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ddLogo2_w2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
