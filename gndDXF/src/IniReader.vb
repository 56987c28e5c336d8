''' <summary>
''' The options file frmMain reads and writes its DXF settings in: the program's INI reader under
''' the name this part uses.
''' </summary>
Friend Class IniReader
    Inherits Global.iniReader.Inireader
    Public Sub New(path As String)
        MyBase.New(path)
    End Sub
End Class
