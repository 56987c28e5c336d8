''' <summary>
''' File helpers the module windows reach through the model.
''' </summary>
Public Module PnWCommon2

    ''' <summary>
    ''' A free .pdf name beside root (yyMMdd_HHmm_ prefix, _A to _Z while locked): the engine's
    ''' clsAPICommon.GetPDFfilename.
    ''' </summary>
    Public Function GetPDFfilename(ByVal root As String) As String
        If mAPICommon Is Nothing Then mAPICommon = New APICommon.clsAPICommon
        Return mAPICommon.GetPDFfilename(root)
    End Function

End Module
