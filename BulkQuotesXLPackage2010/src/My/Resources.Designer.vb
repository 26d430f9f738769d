Namespace My.Resources
    ''' <summary>My.Resources: the ribbon's images (blank placeholders, see README).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("BulkQuotesXLPackage2010.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Excel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Reg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Reg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Select() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Select", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property help() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("help", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico4673() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico4673", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico5123() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico5123", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico5143() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico5143", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico5298() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico5298", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico7474() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico7474", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico859() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico859", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
