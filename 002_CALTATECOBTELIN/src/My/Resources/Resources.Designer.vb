Namespace My.Resources

    ''' <summary>
    ''' The library's own resources (the images its dialogs show).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("CALTATEC.OBTELIN.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property error_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("error_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
