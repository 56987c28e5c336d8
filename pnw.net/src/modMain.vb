''' <summary>
''' The program's start. Start_WPF finds the data and user folders, loads the options and the
''' database and checks the licence; the main window opens only when the check passes. After a
''' failed check the activation window opens, and the program ends whatever is chosen there.
''' </summary>
Module modMain
    Public Sub Main()
        Application.EnableVisualStyles()
        Dim v As Version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
        Dim s As New clsStartup.Start_WPF(v.Major & ";" & v.Minor & ";" & v.Revision)
        If s.OnStart() Then
            Application.Run(New frmMain(s.Api))
        Else
            Try
                ShowActivation()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The activation window, modal as the code shows it; its request names this version.
    ''' </summary>
    Friend Sub ShowActivation()
        Dim v As Version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
        Activation.modSend.Versioning = (CShort(v.Major), CShort(v.Minor), CShort(v.Revision))
        Dim frm As New Activation.Activation
        frm.ShowDialog()
    End Sub
End Module
