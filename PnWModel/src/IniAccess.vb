''' <summary>
''' Passes a section, key and value option write straight to mAPICommon.SetPnWOptEX and returns its
''' Boolean result unchanged.
''' </summary>
Public Module IniAccess
    Public Function SetPnWOptEX(sect As String, key As String, value As String) As Boolean
        Return mAPICommon.SetPnWOptEX(sect, key, value)
    End Function


End Module
