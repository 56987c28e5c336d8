Imports System.Windows.Controls

Module modPolar

	''' <summary>
	''' Must be set before any clsTipPolarDiagram is constructed.
	''' </summary>
	Friend mCanvas As Canvas
	Friend lstLines As List(Of ALine)

End Module
