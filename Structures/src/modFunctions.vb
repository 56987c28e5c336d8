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
End Module
