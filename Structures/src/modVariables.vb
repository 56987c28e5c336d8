''' <summary>
''' Process-wide state shared by the model, its engine and the windows.
''' </summary>
Public Module modVariables
    ''' <summary>Paths and versions: polesnwiresinipath, optionsinipath, dbpath, version, version_full.</summary>
    Public Options As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The options of pnw.ini, keyed "section_key".</summary>
    Public cOptions As New Collection
    Public UsedInWinformsProject As Boolean
    Public StandardToUseLocal As Short
    Public MetricLocal As Boolean
    Public TempFromSagTenForm As Single?
    Public mLoading As String = ""
End Module
