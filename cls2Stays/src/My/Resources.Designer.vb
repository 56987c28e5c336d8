Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("cls2Stays.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  The sidewalk stay drawing on the sidewalk tab.
        '''</summary>
        Friend ReadOnly Property sidewalk_stay6() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sidewalk_stay6"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
