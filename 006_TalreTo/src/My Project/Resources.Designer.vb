' My.Resources of TalreTo: the images of My Project/Resources.resx, read through a ResourceManager
' (written by hand, as the SDK does not generate this file).
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TalreTo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _next() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_next", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property back() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("back", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property settings1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("settings1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property users1_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("users1_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property select_recients_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("select_recients_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property property_sheet_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("property_sheet_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_dependencies_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_dependencies_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property task_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("task_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Candidate30_transp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Candidate30_transp1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
