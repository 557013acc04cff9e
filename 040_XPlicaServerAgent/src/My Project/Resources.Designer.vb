Option Strict On
Option Explicit On

Namespace My.Resources

    ' The program's images (My Project/Resources.resx); each is a blank placeholder.
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("XPlicaServerAgent.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Available() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Available", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property notavailable() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("notavailable", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Restore() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Restore", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ViewSampleFilesIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewSampleFilesIcon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WSRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WSRed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WSYellow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WSYellow", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
