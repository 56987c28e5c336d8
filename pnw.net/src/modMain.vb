''' <summary>
''' The program's start. Start_WPF finds the data and user folders, loads the options and the
''' database and checks the licence; the main window opens when the check passes. After a failed
''' check the activation window opens, and the main window opens only when its Trial mode is chosen,
''' in the program's trial mode.
''' </summary>
Module modMain
    Public Sub Main()
        Application.EnableVisualStyles()
        Dim v As Version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
        Dim s As New clsStartup.Start_WPF(v.Major & ";" & v.Minor & ";" & v.Revision)
        If s.OnStart() OrElse ShowActivation() Then
            Application.Run(New frmMain(s.Api))
        End If
    End Sub

    ''' <summary>
    ''' The activation window, modal as the code shows it; its request names this version.
    ''' </summary>
    Friend Function ShowActivation() As Boolean
        Return Activation.modSend.ShowActivation(Reflection.Assembly.GetExecutingAssembly.GetName.Version)
    End Function
End Module
