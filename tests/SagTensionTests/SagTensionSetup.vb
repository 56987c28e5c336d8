''' <summary>
''' Test helper: the model set up as the program does (ModelSetup), with the stress-strain load
''' cases (the data folder's loadings/) copied beside it and StressStrain pointed at that folder.
''' </summary>
Public Module SagTensionSetup
    Public Function Api() As PnWModel.clspnwmodel
        Dim model = ModelSetup.Api()
        Dim loadings = IO.Path.Combine(ModelSetup.DataDir, "loadings")
        If Not IO.Directory.Exists(loadings) Then
            Dim src = AppDomain.CurrentDomain.BaseDirectory
            Do Until IO.Directory.Exists(IO.Path.Combine(src, "data", "polesnwires"))
                src = IO.Path.GetDirectoryName(src.TrimEnd(IO.Path.DirectorySeparatorChar))
            Loop
            IO.Directory.CreateDirectory(loadings)
            For Each f In IO.Directory.GetFiles(IO.Path.Combine(src, "data", "polesnwires", "loadings"))
                IO.File.Copy(f, IO.Path.Combine(loadings, IO.Path.GetFileName(f)))
            Next
        End If
        StressStrain.modVars.datapath = ModelSetup.DataDir
        Return model
    End Function
End Module
