''' <summary>
''' Read-only view of the rows of one load case; frmMain fills dgv1 and the title.
''' </summary>
Public Class frmLoadtable
End Class
