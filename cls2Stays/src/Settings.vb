''' <summary>
''' Splits one semicolon-separated string into four shared module values through GetData, and
''' declares a structure that groups numeric properties with two text fields.
''' </summary>
Module Settings
	Public mData As String
	Public PartName As String
	Public inif As String
	Public opti As String
	Public Version As String
	Public Sub GetData(sString As String)
		' The input needs at least four fields: any after the fourth are ignored, and fewer make
		' the indexing below fail.
		Dim arr As Object = sString.Split(";"c)
		PartName = CStr(arr(0))
		inif = CStr(arr(1))
		opti = CStr(arr(2))
		Version = CStr(arr(3))
	End Sub
	Public Structure CondParameters0
		Dim CrossSectionArea As Single
		Dim ExpCoeff As Single
		Dim ModElast As Single
		Dim Mass As Single
		Dim Diam As Single
		Dim CableBreakingLoad As Single
		Dim Code As String
		Dim Name1 As String
	End Structure
End Module
