' Extends the WPF application class with an Info property that describes the running assembly's
' metadata through the Visual Basic application services.
Imports System
Imports System.Windows
Imports System.Windows.Media.Animation

Partial Public Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <System.Diagnostics.DebuggerHidden()>
        Get
            ' Each read builds a fresh AssemblyInfo object for this executing assembly.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
