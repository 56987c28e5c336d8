''' <summary>
''' Exposes one public clsDXF instance, created once for module-wide sharing.
''' </summary>
Module modDXFstuff
  Public DXFFile As New clsDXF.clsDXF

End Module
