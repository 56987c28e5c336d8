Imports System.Windows.Controls

Module modPolar

	''' <summary>
	''' The canvas of the diagram last constructed (set by its constructor).
	''' </summary>
	Friend mCanvas As Canvas
	Friend lstLines As List(Of ALine)

End Module
