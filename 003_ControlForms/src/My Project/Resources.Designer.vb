' My.Resources of ControlForms: the images of the toolbars and menus (blank placeholders), read
' from the embedded Resources.resx. Written by hand, since the SDK build does not generate it.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ControlForms.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property interviews() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("interviews", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Calendar_scheduleHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Calendar_scheduleHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExpirationHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExpirationHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HTMLPageHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HTMLPageHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ShowRulelinesHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ShowRulelinesHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PropertiesHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PropertiesHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property saveHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("saveHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property update16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("update16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PrintHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PrintHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pageNumberHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pageNumberHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property excel_new() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("excel_new", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HtmlBalanceBracesHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HtmlBalanceBracesHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SMS16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SMS16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TaskHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TaskHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CopyHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property candidate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("candidate", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
