''' <summary>
''' Report and direction helpers shared by the modules; the work is done by the model's clsMisc.
''' </summary>
Public Module modMisc

    ''' <summary>
    ''' The report styles (Normal, Heading1-3, Title, Norm-bold, Norm-c, Norm-sml, ...) of
    ''' clsMisc.DefineStyles.
    ''' </summary>
    Public Sub DefineStyles(ByVal adocument As MigraDoc.DocumentObjectModel.Document)
        Dim misc As New PnWModel.clsMisc
        misc.DefineStyles(adocument)
    End Sub

    ''' <summary>
    ''' Compass angle (0 to 359, whole degrees) of the resultant of forceInX and forceInY.
    ''' </summary>
    Public Function ReturnResultAngleEX(ByVal forceInX As Single, ByVal forceInY As Single) As Single
        Dim misc As New PnWModel.clsMisc
        Return misc.ReturnResultAngleEX(forceInX, forceInY)
    End Function

End Module
