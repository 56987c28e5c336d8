Namespace My.Resources

    ''' <summary>
    ''' The images of Resources.resx: the logo printed in the report footer (a blank placeholder).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Profile.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property logo30mm600dpi() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo30mm600dpi"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
