''' <summary>
''' The plug-in's file chooser: GndImp asks for the import file through its OpenFileDialog1 when no
''' FileName was set, then closes it.
''' </summary>
Friend Class Form1
    Inherits Form
    Friend WithEvents OpenFileDialog1 As New OpenFileDialog
End Class
