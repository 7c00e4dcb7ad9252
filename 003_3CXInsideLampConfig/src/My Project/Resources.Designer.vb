Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's images (blank placeholders), from My Project/Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("_3CX_InsideLampConfig.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property lightbulb_on() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lightbulb_on", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lightbulb_off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lightbulb_off", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cross() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cross", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cross_download() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cross_download", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property accept() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("accept", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pbx_3cx_icon_FARVE2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pbx_3cx_icon_FARVE2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pbx_Light_logo2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pbx_Light_logo2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
