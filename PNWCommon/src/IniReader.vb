''' <summary>
''' The INI file reader of iniReader under the name the modules use.
''' </summary>
Public Class IniReader
    Inherits Global.iniReader.Inireader

    Public Sub New(ByVal path As String)
        MyBase.New(path)
    End Sub

End Class
