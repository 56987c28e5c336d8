''' <summary>
''' Shared defaults and the soil table read by the calculator window.
''' </summary>
Public Module modValues
  Public sVers As String
  Public Length As Single
  Public Sunk As Single
  Friend Height As Single
  Friend Footing As Single
  Public DefPoleDiam As Single
  Public SoilsTable As DataTable
End Module
