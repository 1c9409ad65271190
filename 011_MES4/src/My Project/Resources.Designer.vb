'------------------------------------------------------------------------------
' My.Resources of MES4: the pictures of "My Project\Resources.resx" (blank placeholders) and
' the program icon MES4.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MES4.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Add_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Clock() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Clock", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteAll_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteAll_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Disabled_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Disabled_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ok_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save_16x16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Start_24x24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Start_24x24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TcpIp_Bad() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TcpIp_Bad", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZALLEVIA_164PX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ZALLEVIA_164PX", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MES4() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("MES4", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
