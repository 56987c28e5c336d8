''' <summary>
''' Switches of the licence client.
''' </summary>
Public Module ThingsToSet
    ''' <summary>
    ''' When True the client's message log is written to netlog.txt in the temporary folder.
    ''' </summary>
    Public DoLogging As Boolean = False
End Module
