Namespace My

    ''' <summary>
    ''' Started on its own, the window needs the model that a host hands it: the program's start
    ''' (clsStartup.Start_WPF) finds the data folder, loads the options and the database and checks
    ''' the licence, and the window opens on that model when the check passes. After a failed check
    ''' the activation window opens, as in the host, and the window opens only in its Trial mode.
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim v As Version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
            Dim s As New clsStartup.Start_WPF(v.Major & ";" & v.Minor & ";" & v.Revision)
            If s.OnStart() OrElse Activation.modSend.ShowActivation(v) Then
                BririRex.clsBririRex.Metric = PnWModel.clspnwmodel.Metric
                ' 603 is the window's designed height.
                MainForm = New frmSagTenAlone(New BririRex.clsBririRex, BririRex.clsBririRex.CondDB, 603, PnWModel.GlobalProperties.Trialmode, 0, New SagFromField.SagFromField("SagTen"), New With {.clspnwmodel = s.Api})
            Else
                e.Cancel = True
            End If
        End Sub

    End Class

End Namespace
