''' <summary>
''' Exposes the running assembly's metadata through an AssemblyInfo built fresh on each read of
''' Info.
''' </summary>
Public Class Application

    Friend ReadOnly Property Info() As ApplicationServices.AssemblyInfo
        <DebuggerHidden()> _
        Get
            Return New ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
