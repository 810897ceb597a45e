Namespace My.Resources

    '''<summary>
    '''  The program's embedded files and images, from My Project\Resources.resx.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("NewFlashBootloader.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property avrdude() As Byte()
            Get
                Return CType(ResourceManager.GetObject("avrdude"), Byte())
            End Get
        End Property

        Friend ReadOnly Property avrdude1() As Byte()
            Get
                Return CType(ResourceManager.GetObject("avrdude1"), Byte())
            End Get
        End Property

        Friend ReadOnly Property libusb0() As Byte()
            Get
                Return CType(ResourceManager.GetObject("libusb0"), Byte())
            End Get
        End Property

        Friend ReadOnly Property micronucleus() As Byte()
            Get
                Return CType(ResourceManager.GetObject("micronucleus"), Byte())
            End Get
        End Property

        Friend ReadOnly Property t45_default() As Byte()
            Get
                Return CType(ResourceManager.GetObject("t45_default"), Byte())
            End Get
        End Property

        Friend ReadOnly Property t85_default() As Byte()
            Get
                Return CType(ResourceManager.GetObject("t85_default"), Byte())
            End Get
        End Property

        Friend ReadOnly Property Logo_Purple_Orage_Green_Website() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Logo_Purple_Orage_Green_Website"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_refresh_216388__2_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_refresh_216388__2_"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property united_states() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("united_states"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brazil() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brazil"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
