''' <summary>
''' Text helpers: IDs, and names kept as XML element names in the program's files.
''' </summary>
Public Module modFunctions
    ''' <summary>An ID with every character other than letters, digits, space, "-", "_" and "." removed.</summary>
    Public Function CleanInput(strIn As String) As String
        Return Text.RegularExpressions.Regex.Replace(strIn, "[^\w\s\-\.]", "")
    End Function

    Public Function EncodeFilePath(sPath As String) As String
        Return Xml.XmlConvert.EncodeLocalName(sPath)
    End Function

    Public Function DecodeFilePath(sName As String) As String
        Return Xml.XmlConvert.DecodeName(sName)
    End Function

    Public Function EncodeXMLname(sName As String) As String
        Return EncodeFilePath(sName)
    End Function

    Public Function DecodeXMLname(sName As String) As String
        Return DecodeFilePath(sName)
    End Function

    ''' <summary>
    ''' The options pages appended to a report: OptionsWPF's API.Report for the named option tabs
    ''' (all tabs when none are named). OptionsWPF references this part, so it is reached by name;
    ''' where it is not beside the program there are no options pages (Nothing).
    ''' </summary>
    Public Function OptionsReport(Optional sections As String() = Nothing) As PNWReports.Structures.Section
        Dim api As Type = Type.GetType("OptionsWPF.API, OptionsWPF")
        If api Is Nothing Then Return Nothing
        Return api.GetMethod("Report").Invoke(Nothing, New Object() {False, sections})
    End Function
End Module
