' Holds the application's options dialog and option reporting, driven by a JSON description of
' sections, subsections and options. Initiate must run first: it loads the embedded options.json,
' appends any add-on section and reads locked controls. Display then builds one tab per section,
' and SaveData holds edits until Save or SaveAs writes them through clspnwmodel.SetPnWOpt. Writing
' can require a password. Report walks the same JSON to list current values in a report section.
' Option Compare Text makes the = comparisons and Select Case matches below case-insensitive, but
' not Dictionary lookups or String methods.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Forms.Integration
Imports System.IO
Imports DBPasswd
Imports iniReader
Imports PNWReports.Structures
Imports System.Web.Script.Serialization
Imports Structures
Imports PnWModel
Imports PNWCommon
Imports System.Windows.Documents
Public Module API
	Dim PNWVersion As String
	Friend pnwmodel1 As New PnWModel.clspnwmodel
	Friend Form As New OptionsPage
	Dim OptionsIni As iniReader.Inireader  'used to find the current settings loaded from disk

	''' <summary>
	''' After Initiate holds a single "sections" key whose value is an array of section
	''' dictionaries. Late binding is used throughout to index into it.
	''' </summary>
	Dim JSONOptions As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
	''' <summary>
	''' Pending edits, keyed by an outer key, then by ini section, then by option key to value.
	''' SaveEX ignores the outer key when writing.
	''' </summary>
	Friend SaveData As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))
	''' <summary>
	''' Maps each section id to its tab index. It is rebuilt whenever Display opens a hidden form.
	''' </summary>
	Dim TabNames As Dictionary(Of String, Integer)
	Friend OptionsStyles As PNWCommon.StylesDict.PNWStylesDict = New PNWCommon.StylesDict.PNWStylesDict($"OptionsWPF;component/Styles.xaml")
	''' <summary>
	''' Each entry pairs a tab with an option name, as read from controls.res.
	''' </summary>
	Friend LockedControls As New List(Of Tuple(Of String, String))

	''' <summary>
	''' Any exception here is only shown in a message, which can leave JSONOptions empty. Display
	''' and Report then fail inside their own handlers.
	''' </summary>
	Public Sub Initiate(OptionsPath As String, Vers As String)
		Try
			Dim Savedir As String = Directory.GetCurrentDirectory & "\"
			' Lets the WPF window get keyboard input when it is shown modelessly from a Windows
			' Forms host.
			ElementHost.EnableModelessKeyboardInterop(Form)
			OptionsIni = New iniReader.Inireader(OptionsPath)
			PNWVersion = Vers

			Dim jsonsource = System.Windows.Application.GetResourceStream(New Uri("OptionsWPF;component/options.json", UriKind.Relative))
			Dim j As New StreamReader(jsonsource.Stream)
			JSONOptions = New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(j.ReadToEnd)

			' Must follow the JSON load, because it extends the "sections" array read above.
			GetAddonOptionInfo()
			GetLockedControls()
		Catch ex As Exception
			MsgBox("Error in Options.Initiate" & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Options")
		End Try
	End Sub

	Private Sub GetLockedControls()
		'if a controls.res file exists then get any locked controls here
		Try
			Dim asslocation = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly.Location)
			Dim filename As String = asslocation & "\" & "controls.res"
			If File.Exists(filename) Then
				'open the file and process it here
				Dim lockedfile As StreamReader = New StreamReader(filename)
				Dim alllocks As String = lockedfile.ReadToEnd
				lockedfile.Close()
				' Each non-blank line is "tab;option". A line with no ';' makes parts(1) throw,
				' which stops the loop, but entries added before it are kept.
				Dim locks() As String = Split(alllocks, vbCrLf)
				For Each lockedcontrol In locks
					If lockedcontrol.Trim.Length > 0 Then
						Dim parts() As String = Split(lockedcontrol, ";")
						LockedControls.Add(New Tuple(Of String, String)(parts(0), parts(1))) ' index 0 = tab, index 1 = option name
					End If
				Next
			End If

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, Assembly.GetCallingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod().Name)
		End Try

	End Sub
	Private Sub GetAddonOptionInfo()
		Try
			Dim addoninfo As Object
			' The add-on string is treated as one extra section object, appended after the
			' built-in sections.
			Dim addonoptions As String = pnwmodel1.GetSRFOptionsString
			If addonoptions.Trim.Length > 0 Then
				addoninfo = New JavaScriptSerializer().DeserializeObject(addonoptions)
				' VB array bounds are upper indexes, so this gives one spare slot. With 5
				' sections, newjson(5) has slots 0-4 for the copies and slot 5 for the add-on.
				Dim newjson(JSONOptions.Item("sections").length) As Object
				Array.Copy(JSONOptions.Item("sections"), newjson, JSONOptions.Item("sections").length)
				newjson(JSONOptions.Item("sections").length) = addoninfo
				' Clearing drops any other top-level keys, leaving only the extended "sections".
				JSONOptions.Clear()
				JSONOptions.Add("sections", newjson)
			End If
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	'WhichTab determines which tab to show on the options form
	Public Sub Display(Optional ByRef WhichTab As String = "", Optional modal As Boolean = False)
		' When the form is already open, only the selected tab changes. Otherwise the tabs, tab
		' map and pending edits are rebuilt before showing it.
		Try
			If Form.IsVisible Then
				If WhichTab <> "" And TabNames.ContainsKey(WhichTab) Then
					Form.TabControl.SelectedIndex = TabNames.Item(WhichTab)
				End If
			Else
				PnWCommon.StylesDict.Styles = OptionsStyles

				Form.TabControl.Items.Clear()

				'if there is no error in the JSON options, add them here
				TabNames = New Dictionary(Of String, Integer)
				For Each aSection In JSONOptions("sections")
					Form.TabControl.Items.Add(Controls.Section(aSection))
					' Reading Count before Add makes the value equal the tab's position. A
					' duplicate id throws, so the form is not shown.
					TabNames.Add(aSection("id"), TabNames.Count)
				Next
				If WhichTab <> "" And TabNames.ContainsKey(WhichTab) Then
					Form.TabControl.SelectedIndex = TabNames.Item(WhichTab)
				End If

				' Opening the form discards any edits that were staged but never saved.
				SaveData = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))

				' The title only changes when a saved option set is recorded, so otherwise the
				' previous title stays.
				Dim currentoptionsfile As String = OptionsIni.ReadString("misc", "currentoptionsfile")
				If currentoptionsfile.Length > 0 Then
					currentoptionsfile = Path.GetFileNameWithoutExtension(currentoptionsfile)
					Form.Title = "Options - " & currentoptionsfile
				Else
				End If
				If modal Then
					Form.ShowDialog()
				Else
					Form.Show()
				End If
			End If
		Catch ex As Exception
			MsgBox("Error in Options.Display" & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Options")
		End Try
	End Sub


	''' <summary>
	''' Returns {value, label} pairs, which GetOptRep matches on item(0) and shows as item(1). An
	''' unknown key gives an empty collection, and an error gives Nothing.
	''' </summary>
	Friend Function DynamicOptions(key As String) As Collection

		Try
			Dim result As New Collection
			Select Case key
				Case "srftype"
					'get srf types from DLL
					Try
						Dim srfarray = (New SRF.clsSRF).GetSRFlist
						' Index 0 of the list is skipped, and the row index itself becomes the
						' stored value.
						For rowindex = 1 To srfarray.Length - 1
							result.Add({rowindex, srfarray(rowindex)})
						Next
					Catch ex As Exception

					End Try

				Case "icelist"
					Dim ice As New List(Of String)
					' Up to four ice labels are read, blank ones are dropped, and "None" is always
					' offered first.
					For x As Int16 = 1 To 4
						Dim iceopt As String = clspnwmodel.GetPnWOpt("sagten", "icelabel" & x.ToString, "")
						If iceopt.Length > 0 Then ice.Add(iceopt)
					Next
					result.Add({"None", "None"})
					For Each item In ice
						result.Add({item, item})
					Next
				Case "conductors"
					result.Add({"", ""})
					For Each cond In clspnwmodel.CondDB
						result.Add({cond.code, cond.code})
					Next
				Case "soiltypes"
					If Not IsNothing(Soil_table) AndAlso Soil_table.Rows.Count > 0 Then
						result.Add({"", ""})
						' Soil rows are offered in code order.
						For Each SoilRow In Soil_table.Select(Nothing, "code")
							result.Add({SoilRow("code"), SoilRow("code")})
						Next
					End If
				Case "workingset"
					result.Add({"", ""})
					Dim data As New DataTable
					data.Columns.Add("setnames")
					Dim worksets As New List(Of String)
					worksets = pnwmodel1.WorkingSetList
					If Not IsNothing(worksets) AndAlso worksets.Count > 0 Then
						worksets.Sort()
						For Each setname In worksets
							result.Add({setname, setname})
						Next
					End If
				Case "standards"
					' standards.res sits beside the ini file and holds one "value,label" per line.
					' A line without a comma throws and makes the whole call return Nothing.
					Dim pnwinipath As String = CType(Options("polesnwiresinipath"), String)
					pnwinipath = Path.GetDirectoryName(pnwinipath)
					Using sr As StreamReader = New StreamReader(pnwinipath & "\standards.res")
					While Not sr.EndOfStream
						Dim line As String = sr.ReadLine
						Dim parts() As String = line.Split(",")
						result.Add({parts(0), parts(1)})
					End While
					End Using
			End Select
			Return result
		Catch ex As Exception
			MsgBox("Error in Options.DynamicOptions" & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Options")
			Return Nothing
		End Try
	End Function

	Friend Sub Save(Optional ShowMsg As Boolean = True, Optional IsSaveAs As Boolean = False)
		Try
			' Staged values are only written when no password is required or the entered one
			' matches.
			Dim PasswordProtected As Boolean = checkforSQL()
			Dim ValidPassword As Boolean = CheckForValidPassword(PasswordProtected)
			If Not PasswordProtected Or (PasswordProtected = True And ValidPassword = True) Then
				' After a silent write, IsSaveAs goes on to the save-as form without a preset
				' file.
				SaveEX(ShowMsg)
				If IsSaveAs Then
					Dim fSAVE As New frmOptsSave
					fSAVE.ShowDialog()
				End If
			End If
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, Assembly.GetCallingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub
	Private Function checkforSQL() As Boolean
		' Late binding concatenates, then compares numerically. "6" becomes "06", which equals 6,
		' while an empty value becomes "0", which gives False.
		If "0" & clspnwmodel.GetPnWOpt("misc", "licencetype") = 6 Then Return True Else Return False
	End Function
	Private Function CheckForValidPassword(AskForPassword As Boolean) As Boolean
		'if an options file is to be saved, or if PnW was started using an options file, then check for a valid password
		Try
			' A False argument returns True at once with no prompt, so callers can pass the
			' protection flag directly.
			If AskForPassword Then
				Dim pass = InputBox("Enter Options password", "Password")
				Dim props As New DBPasswd.Props
				props.DBpath = Options("dbpath")
				' The entry is compared with the password DBPasswd reports for the database at
				' Options("dbpath").
				If pass <> props.CurrentPassword Then
					MsgBox("Invalid password", vbInformation, "Database")
					Return False
				Else
					Return True
				End If
			Else
				Return True
			End If
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, Assembly.GetCallingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod().Name)
			Return False
		End Try
	End Function
	Private Sub SaveEX(Optional ShowMsg As Boolean = True)
		Try
			' Each staged value is written under its ini section and key. The store is then reset
			' so a later save does not write the same edits again.
			For Each tab As Object In SaveData
				For Each section As Object In tab.Value
					For Each Opt In section.Value
						clspnwmodel.SetPnWOpt(section.Key, Opt.Key, Opt.Value)
					Next
				Next
			Next
			SaveData = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))

			If ShowMsg Then
				MsgBox("Options have been saved", vbInformation, "Options")
				' The current option set is read anew from the ini file at
				' Options("optionsinipath") before the user is offered a second save into it.
				Dim allpnwoptions As New iniReader.Inireader(Options("optionsinipath"))
				Dim currentoptionsfile As String = allpnwoptions.ReadString("misc", "currentoptionsfile", "")
				If currentoptionsfile.Length > 0 Then
					Dim currentoptionsfilepath As String = allpnwoptions.ReadString("misc", "currentoptionsfilepath", "")
					Select Case MsgBox("Do you also want to save the changes to the saved option set " & currentoptionsfile & vbCrLf & currentoptionsfilepath, vbYesNo, "Save options")
						Case Microsoft.VisualBasic.MsgBoxResult.Yes
							Dim fsave As New frmOptsSave()
							fsave.aFile = currentoptionsfilepath
							fsave.ShowDialog()
						Case Microsoft.VisualBasic.MsgBoxResult.No

					End Select
				End If
			End If

		Catch ex As Exception
			MsgBox("Error in Options.Save" & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Options")
		End Try
	End Sub
	Friend Sub SaveAs(Optional ByVal aFile As String = "")

		Try
			' An empty aFile routes through Save, so the password check and the save-as form match
			' the normal path. The OrElse below prompts only when the licence requires it.
			If aFile = "" Then
				Save(False, True)
			Else
				Dim PasswordProtected As Boolean = checkforSQL()
				If Not PasswordProtected OrElse CheckForValidPassword(True) Then
					SaveEX(False)
					Dim fSAVE As New frmOptsSave
					fSAVE.aFile = aFile
					fSAVE.ShowDialog()
				End If
			End If

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, "Save options as")
		End Try

	End Sub
	''' <summary>
	''' Produces a standalone report section, optionally starting on a new page, filled by
	''' GetOptRep.
	''' </summary>
	Public Function Report(Optional breakbefore As Boolean = False, Optional SectionsToInclude As String() = Nothing) As PNWReports.Structures.Section
		Try
			Dim result As New PNWReports.Structures.Section(PNWVersion)
			If breakbefore Then result.BreakPageBefore = True
			GetOptRep(result, SectionsToInclude)
			Return result
		Catch ex As Exception
			MsgBox("Error in Options.Report" & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Options")
			Return Nothing
		End Try
	End Function
	Public Sub GetOptRep(ByRef result As PNWReports.Structures.Section, Optional SectionsToInclude As String() = Nothing)
		Try
			Dim asect As String
			Dim sectionname As String = OptionsIni.ReadString("misc", "currentoptionsfile")
			If sectionname.Length > 0 Then sectionname = " - " & Path.GetFileNameWithoutExtension(sectionname)
			result.Add(ColumnSpan("Options" & sectionname, "subheader"))
			' A section is listed when no filter is given, or when its title matches one of the
			' filter titles, ignoring case.
			For Each aSection In JSONOptions("sections")
				'If the options address linked to by the report does not have the section defined
				If IsNothing(SectionsToInclude) OrElse SectionsToInclude.Contains(aSection("title"), StringComparer.OrdinalIgnoreCase) Then
					result.Add(P(aSection("title"), "subsubheader"))
					Dim atable As New FlowStructures.Table({2, 1})
					For Each aSubSection In aSection("subsections")
						' Options of an excluded subsection are still read, but no heading or rows
						' are added for it.
						Dim includesub As Boolean = IncludeThisSubSection(aSubSection)
						If includesub AndAlso aSubSection.containskey("title") AndAlso Not aSubSection("title") = "" Then
							atable.AddHeading((aSubSection("title")))
						End If
						For Each aOpt In aSubSection("options")
							Debug.Print("opt report {0} ", aOpt("description").ToString)
							' The second ini entry is the ini section holding this option's value.
							asect = aOpt("ini")(1).ToString
							Dim val As String = clspnwmodel.GetPnWOpt(asect, aOpt("id"))
							Debug.Print("opt report {0} {1}", aOpt("description").ToString, val.ToString)
							' For a checkbox only "0" reads as No, and any other stored text reads
							' as Yes.
							If aOpt("type") = "checkbox" Then
								val = If(val = "0", "No", "Yes")
							ElseIf aOpt("type") = "radio" Then
								Dim opts
								If TypeOf (aOpt("options")) Is String Then
									opts = DynamicOptions(aOpt("options"))
								Else
									opts = aOpt("options")
								End If
								' The stored value is replaced by its label. For example, stored
								' "2" with options {{"1","A"},{"2","B"}} reports "B".
								For Each item In opts
									If val = item(0) Then val = item(1)
								Next
							End If
							If includesub Then
								Dim opname As String = ReplaceFormatting(aOpt("description").ToString)
								atable.Add({opname, val.ToString.Replace("^2", Chr(178)).Replace("degC", Chr(176) & "C")})
							End If
						Next
					Next
					' The table is added even when every subsection was excluded.
					result.Add(atable)
				End If
			Next

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub
	''' <summary>
	''' Only the first option of the subsection is checked. A "loading..." ini section whose "name"
	''' is blank excludes the whole subsection from the report.
	''' </summary>
	Private Function IncludeThisSubSection(ByVal aSubsection As Object) As Boolean
		Dim asection As String = aSubsection("options")(0)("ini")(0).ToString
		Dim value As String = aSubsection("options")(0)("ini")(1).ToString
		If value.StartsWith("loading") Then
			Dim loadingname As String = clspnwmodel.GetPnWOpt(value, "name").ToString.Trim()
			If loadingname.Length = 0 Then
				Return False
			End If
		End If
		Return True
	End Function

	''' <summary>
	''' Turns "^2" into a superscript two, "degC" into a degree sign before C, and Ft, Wn and Gs
	''' into subscript forms. String.Replace is case-sensitive even under Option Compare Text.
	''' </summary>
	Private Function ReplaceFormatting(ByVal sIn As String) As String
		ReplaceFormatting = sIn
		ReplaceFormatting = ReplaceFormatting.Replace("^2", Chr(178)).Replace("degC", Chr(176) & "C")
		ReplaceFormatting = ReplaceFormatting.Replace("Ft", "Fₜ").Replace("Wn", "Wₙ").Replace("Gs", "Gₛ")
	End Function

End Module
