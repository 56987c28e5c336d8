''' <summary>
''' Startup window is Activation.xaml, set by StartupUri in Application.xaml.
''' </summary>
Class Application

    ' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
    ' can be handled in this file.

End Class
