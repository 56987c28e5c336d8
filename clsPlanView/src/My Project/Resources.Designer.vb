Namespace My.Resources

    ''' <summary>
    ''' The texts of Resources.resx: the plan view's DXF header with its layer table (a blank placeholder).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("clsPlanView.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property dxfhead_cct_layers() As String
            Get
                Return ResourceManager.GetString("dxfhead_cct_layers")
            End Get
        End Property
    End Module
End Namespace
