Imports System.Web.Script.Serialization

Module misc1
    ''' <summary>
    ''' cl, resfile and mDBpath are shared with Props.
    ''' </summary>
    Friend cl As New Dictionary(Of String, String)
    Friend resfile As String
    Friend datapath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires"
    Friend mDBpath As String

	''' <summary>
	''' Parses pnw.ini as JSON and indexes it by section, then by key. Only KeyNotFoundException
	''' returns Def, so a missing file or bad JSON still throws.
	''' </summary>
	Friend Function GetPnWOpt(sect As String, key As String, Def As String)
		Try
			Dim fname As String = datapath & "\pnw.ini"
			Dim sr As New IO.StreamReader(fname)
			Dim userSettings As String = sr.ReadToEnd
			sr.Close()

			Dim serialiser As JavaScriptSerializer = New JavaScriptSerializer()
			Dim userObjects As Object = serialiser.DeserializeObject(userSettings)
			Dim x As Object = userObjects(sect)(key)

			Return x
		Catch ex As KeyNotFoundException
			Return Def
		End Try
	End Function
End Module
