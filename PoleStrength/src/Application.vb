''' <summary>
''' Namespace and class name must match x:Class in Application.xaml, whose StartupUri opens the
''' first window.
''' </summary>
Public Class Application

    ' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
    ' can be handled in this file.

End Class
