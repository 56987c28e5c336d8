' Reads and writes the program's pole, conductor and construction data and builds the empty tables
' used for tip and cross-arm loads. Imports either read a settings-style .pnw file or the first
' sheet of an Excel workbook. In both cases the whole XML database at clspnwmodel.PnWDB is loaded
' into a DataSet, rows are appended to its "structures1" table, and the result is written back, so
' new data is only seen after a restart. Lookups work on the in-memory collections StructuresDB,
' StructuresDB_temp and the other DB collections, filtered by working set name. Option Compare
' Text makes every "=" and "<>" string comparison here ignore case.
Option Compare Text

Imports Structures.modStructures
Imports Structures.modDBs
Imports Structures.modGeneral
Imports Structures.modPoleDesign
Imports Structures.ModStrings
Imports System.Xml
Public Class DataTablesFunctions

    Public Shared Function GetPoleStructure(sPoleType As String, Optional Copy As Boolean = False) As (StructParameters?, Boolean)
        Return Structures.modDBs.GetPoleStructure(sPoleType, Copy)
    End Function

    ''' <summary>
    ''' Looks up a pole type first in StructuresDB, then in StructuresDB_temp. When it is found only
    ''' in the temp collection and Copy is True, the entry is also added to StructuresDB under the
    ''' same key, and the second tuple item reports that. A blank name or "user defined" returns
    ''' Nothing, which for this tuple means (Nothing, False). No duplicate-key error can come from
    ''' the Add, because the first branch already showed the key is absent from StructuresDB.
    ''' </summary>
    Public Shared Function GetPoleStructure0(sPoleType As String, Optional Copy As Boolean = False) As (StructParameters?, Boolean)
        Try
            If sPoleType.Trim.Length <= 0 OrElse sPoleType.ToLower = "user defined" Then Return Nothing

            Dim retStru As StructParameters
            Dim aColl As Collection
            Dim newType As Boolean = False
            Dim AddedtoDB As Boolean = False
            If StructuresDB.Contains(sPoleType) Then
                aColl = StructuresDB
            ElseIf StructuresDB_temp.Contains(sPoleType) Then
                aColl = StructuresDB_temp
                newType = True
            Else

                MsgBox($"Pole type {sPoleType} was not found", MsgBoxStyle.Critical, "Pole Types")
                Return (Nothing, False)
            End If

            ' The collection item is unboxed into a local copy here, so the AddedFromTemp flag set
            ' below is carried only by the copy stored in StructuresDB; the entry in
            ' StructuresDB_temp keeps its old flag.
            retStru = aColl(sPoleType)
            If newType AndAlso Copy Then
                retStru.AddedFromTemp = True
                StructuresDB.Add(retStru, sPoleType)
                AddedtoDB = True
            End If
            Return (retStru, AddedtoDB)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return (Nothing, False)
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the licencetype option equals 6 or when the database option holds a path
    ''' with a folder part. For example, "data\poles.xml" yields "data" and so True, while a bare
    ''' "poles.xml" yields "" and so False. Any exception is reported and treated as False.
    ''' </summary>
    Public Shared Function NeedToGetPassword() As Boolean
        Try
            If clspnwmodel.GetPnWOpt("misc", "licencetype", 0) = 6 Then Return True
            Dim dbPath As String = clspnwmodel.GetPnWOpt("misc", "database")
            If System.IO.Path.GetDirectoryName(dbPath) <> "" Then Return True
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Prompts for a password and compares it with CurrentPassword after the Props object has been
    ''' pointed at the path from CommonInfo("dbpath"). Because of Option Compare Text, the
    ''' "&lt;&gt;" test ignores letter case. Any exception gives False.
    ''' </summary>
    Public Shared Function DBpasswordIsOK() As Boolean
        Try
            Dim aCode As String = InputBox("Enter database password", "Password")
            Dim DBprops As New DBPasswd.Props
            DBprops.DBpath = clspnwmodel.CommonInfo("dbpath")
            If aCode <> DBprops.CurrentPassword Then
                DBprops = Nothing
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds an empty table with one row per circuit for tip loads. Columns have fixed names and
    ''' types. "weight" and "diam" default to 0, so rows added without them still hold numbers.
    ''' "unique" auto-increments from the DataColumn defaults (seed 0, step 1), giving each row a
    ''' distinct key.
    ''' </summary>
    Public Function TipTable() As DataTable
        Dim DColumns() = {New DataColumn("Include", GetType(Boolean)),
                          New DataColumn("Circuit ID", GetType(String)),
                          New DataColumn("Angle", GetType(Single)),
                          New DataColumn("Conductor", GetType(String)),
                          New DataColumn("Num Conductors", GetType(Single)),
                          New DataColumn("Attach Ht", GetType(Single)),
                          New DataColumn("Span Length", GetType(Single)),
                          New DataColumn("MES", GetType(Single)),
                          New DataColumn("vertical", GetType(Single)),
                          New DataColumn("strsect", GetType(String)),
                          New DataColumn("sectlen", GetType(Single)),
                          New DataColumn("iceperc", GetType(Single)),
                          New DataColumn("tenstype", GetType(String)),
                          New DataColumn("tensvalue", GetType(Single)),
                          New DataColumn("weight", GetType(Single)),
                          New DataColumn("diam", GetType(Single)),
                          New DataColumn("tensionkN", GetType(Single)),
                          New DataColumn("unique", GetType(Integer))}
        Dim aTable = New DataTable
        For Each dc In DColumns
            aTable.Columns.Add(dc)
        Next
        aTable.Columns("weight").DefaultValue = 0
        aTable.Columns("diam").DefaultValue = 0
        aTable.Columns("unique").AutoIncrement = True
        Return aTable

    End Function

    ''' <summary>
    ''' Chooses the importer by file extension. With Option Compare Text, ".PNW" or ".XLSX" match as
    ''' well; any other extension is ignored without a message.
    ''' </summary>
    Friend Sub mImporttoDatabase(aFile As String)
        Dim mExt As String
        Try
            mExt = IO.Path.GetExtension(aFile)
            Select Case mExt
                Case ".pnw"
                    Importv6PoleDataFile(aFile)
                Case ".xlsx", ".xls"
                    Importv7ExcelPoleFile(aFile)
                Case Else
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Appends every Excel row whose first cell is not blank to "structures1" and then rewrites the
    ''' whole database with its schema. Rows are appended as they come; unlike the .pnw import there
    ''' is no replace prompt. The count shown covers only rows that Copyy filled without error.
    ''' </summary>
    Private Sub Importv7ExcelPoleFile(aFile As String)
        Try
            Dim aExcel As ExcelWrapper.ExcelFile
            aExcel = New ExcelWrapper.ExcelFile(aFile, False)
            If aExcel.FileOpenedOK Then
                Dim dt1 As New DataTable
                dt1 = aExcel.GetFirstSheet(Nothing)
                Dim ds0 As New DataSet
                Dim xmlStruct11 As XmlReader

                ' The full database is read before any row is added, so that the later WriteXml
                ' saves every table and not just the imported one.
                xmlStruct11 = XmlReader.Create(clspnwmodel.PnWDB, New XmlReaderSettings)
                ds0.ReadXml(xmlStruct11)
                xmlStruct11.Close()
                Dim t1 = ds0.Tables("structures1")
                Dim row1 As DataRow
                Dim k As Short = 0
                Dim anImportRow As DataRow
                For Each row1 In dt1.Rows
                    If Not IsDBNull(row1(0)) AndAlso row1(0).ToString.Trim.Length > 0 Then
                        anImportRow = t1.NewRow
                        If Copyy(anImportRow, row1) Then
                            t1.Rows.Add(anImportRow)
                            k += 1
                        End If
                    End If
                Next
                ds0.WriteXml(clspnwmodel.PnWDB, XmlWriteMode.WriteSchema)
                MsgBox($"{k.ToString} poles imported. You will need to restart the program{vbCrLf}in order to use the updated data", MsgBoxStyle.Information, "Import")

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ": " & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Maps spreadsheet columns by position onto named "structures1" columns. Source columns 18,
    ''' 19, 21 and 22 are not read. If any assignment throws, the code is shown with the error and
    ''' False is returned, and the caller drops the partly filled row.
    ''' </summary>
    Private Function Copyy(drDest As DataRow, drSource As DataRow) As Boolean

        Try
            drDest("code") = drSource(0)
            drDest("description") = drSource(1)
            drDest("defLength") = drSource(2)
            drDest("defSunk1") = drSource(3)
            drDest("defHeight") = drSource(4)
            drDest("material") = drSource(5)
            drDest("weightTotal") = drSource(6)
            drDest("diamTipLong") = drSource(7)
            drDest("diamTipTrans") = drSource(8)
            drDest("diamAvLong") = drSource(9)
            drDest("diamAvTrans") = drSource(10)
            drDest("diamGLLong") = drSource(11)
            drDest("diamGLTrans") = drSource(12)
            drDest("diamButtLong") = drSource(13)
            drDest("diamButtTrans") = drSource(14)
            drDest("limitnowind") = drSource(15)
            drDest("limitwind1") = drSource(16)
            drDest("limitwind2") = drSource(17)
            drDest("limitultimate") = drSource(17)
            drDest("limitdownult") = drSource(23)
            drDest("limitultimatetrans") = drSource(20)
            drDest("remarks") = drSource(24)
            ' Favourite is only written when the cell has text; otherwise the new row keeps the
            ' column's default.
            If Not IsDBNull(drSource(25)) AndAlso drSource(25).ToString.Trim.Length > 0 Then drDest("Favourite") = drSource(25)
            drDest("setName") = drSource(26)
            ' A blank geometry cell counts as True. Otherwise CBool converts it, so "False" or "0"
            ' gives False, and text that cannot be converted throws and rejects the row.
            If Not IsDBNull(drSource(27)) AndAlso drSource(27).ToString.Trim.Length > 0 Then
                drDest("geometry") = CBool(drSource(27))
            Else
                drDest("geometry") = True
            End If
            Return True
        Catch ex As Exception
            MsgBox("Code: " & drSource(0) & vbCrLf & ex.Message, MsgBoxStyle.Information, "Import")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Imports pole types from an INI-style file whose general/type is "settingsFile".
    ''' general/structures gives the number of structures. Each structure uses 32 consecutive
    ''' numbered keys in the [structures] section, so key = i*32 + k. For example, structure i=2,
    ''' field k=5 reads key "69". Rows are built field by field and added unless the user declines
    ''' to replace an existing code.
    ''' </summary>
    Private Sub Importv6PoleDataFile(aFile As String)
        'open and read v6 data file

        Dim gg As String
        Dim ds0 As New DataSet
        Try
            Dim anItem() As String
            Dim iniFile As New iniReader.Inireader(aFile)
            Dim ty = iniFile.ReadString("general", "type")
            If ty = "settingsFile" Then
                Dim xmlStruct10 As XmlReader

                xmlStruct10 = XmlReader.Create(clspnwmodel.PnWDB, New XmlReaderSettings)
                ds0.ReadXml(xmlStruct10)
                xmlStruct10.Close()
                ' The count is read as text and converted implicitly to Short. Non-numeric text
                ' throws and ends the import through the outer handler.
                Dim numStruct As Short = iniFile.ReadString("general", "structures")
                Dim ik As Short = 0
                Dim rep As Short = 0
                ' ik counts rows added and rep counts rows replaced. A replaced row lowers ik by
                ' one here, and the later ik += 1 puts it back, so replacements are not also
                ' counted as additions.
                If numStruct > 0 Then
                    For i As Short = 0 To numStruct - 1
                        Dim anImportRow As DataRow = ds0.Tables("structures1").NewRow
                        Dim addThis As Boolean = True
                        For k As Short = 1 To 32
                            gg = iniFile.ReadString("structures", CStr(i * 32 + k), "")
                            Debug.Print("k {0} s1 {1}", k, gg)
                            Select Case k
                                ' Field 23 holds comma-separated values. For "5,6,7", limitnowind
                                ' gets 5 and limitwind1 gets 6, while limitwind2, limitultimate
                                ' and limitlong all get 7. Empty parts are skipped. A value with
                                ' fewer than three parts, or with non-numeric text, throws part
                                ' way through and is swallowed, so assignments made before the
                                ' failure remain.
                                Case 23
                                    Try
                                        anItem = gg.Split(",")
                                        If anItem(0).Length > 0 Then anImportRow.Item("limitnowind") = CSng(anItem(0))
                                        If anItem(1).Length > 0 Then anImportRow.Item("limitwind1") = CSng(anItem(1))
                                        If anItem(2).Length > 0 Then
                                            anImportRow.Item("limitwind2") = CSng(anItem(2))
                                            anImportRow.Item("limitultimate") = CSng(anItem(2))
                                            anImportRow.Item("limitlong") = CSng(anItem(2))
                                        End If
                                    Catch ex As Exception
                                    End Try
                                ' Only the third comma-separated value of fields 24 and 25 is
                                ' used. A missing or non-numeric third value leaves the column at
                                ' its default.
                                Case 24
                                    Try
                                        anItem = gg.Split(",")
                                        If anItem(2).Length > 0 Then
                                            anImportRow.Item("limitultimatetrans") = CSng(anItem(2))
                                        End If
                                    Catch ex As Exception
                                        Debug.Print(ex.Message)
                                    End Try

                                Case 25
                                    Try
                                        anItem = gg.Split(",")
                                        If anItem(2).Length > 0 Then
                                            anImportRow.Item("limitdownult") = CSng(anItem(2))
                                        End If
                                    Catch ex As Exception
                                    End Try

                                Case 32
                                    If gg = "1" Then
                                        anImportRow.Item("geometry") = False
                                    Else
                                        anImportRow.Item("geometry") = True
                                    End If
                                Case 29
                                    ' Text comparison makes "Y" and "YES" count too; anything
                                    ' else, including a missing key, stores False.
                                    If gg = "y" Or gg = "yes" Then
                                        anImportRow.Item("favourite") = True
                                    Else
                                        anImportRow.Item("favourite") = False
                                    End If
                                Case 28
                                    anImportRow.Item("remarks") = gg
                                Case 30
                                    anImportRow.Item("setName") = gg
                                Case 31
                                    anImportRow.Item("maxDevAngle") = gg
                                ' Fields 2 to 22 go to columns by position (k-1), so they depend
                                ' on the column order of "structures1" in the stored schema.
                                Case 2 To 22
                                    anImportRow.Item(k - 1) = gg
                                Case 26, 27 'non storing values
                                ' Field 1 is the pole code. It is checked against existing rows
                                ' before it is stored, and quotes are doubled so that a code
                                ' containing an apostrophe still forms a valid Select filter.
                                Case 1
                                    Debug.Print("code " & gg)
                                    Dim got = ds0.Tables("structures1").Select("code='" & gg.Replace("'", "''") & "'")
                                    If got.Count > 0 Then
                                        Select Case MsgBox($"Pole type {gg} is already in the database.{vbCrLf}Do you want to replace it?", MsgBoxStyle.YesNo, "Import")
                                            Case MsgBoxResult.Yes
                                                ' The matching row is removed and the loop is left
                                                ' at once. Continuing a For Each over Rows after
                                                ' Remove would throw, because the collection has
                                                ' changed.
                                                For Each row As DataRow In ds0.Tables("structures1").Rows
                                                    If row("code") = gg Then
                                                        ds0.Tables("structures1").Rows.Remove(row)
                                                        Exit For

                                                    End If
                                                Next
                                                rep += 1
                                                ik -= 1
                                            ' Declining leaves the field loop early, so the
                                            ' remaining keys of this structure are not read and
                                            ' the row is never added.
                                            Case MsgBoxResult.No
                                                addThis = False

                                                Exit For
                                        End Select
                                    End If
                                    anImportRow.Item(k - 1) = gg
                                Case Else
                            End Select
                        Next
                        If addThis Then
                            ds0.Tables("structures1").Rows.Add(anImportRow)
                            ik += 1
                        End If
                    Next
                End If
                ' When saving fails, the method stops without showing the completion messages.
                If Not modCommonAPI_model.mAPICommon.SaveTablestoXML(ds0) Then Exit Sub
                MsgBox($"Import completed{vbCrLf}{ik.ToString} records added{vbCrLf}{rep.ToString} records replaced", MsgBoxStyle.Information, "Import")
                MsgBox("Data has been saved. You will need to restart the program" & vbCrLf & "in order to use the updated data", MsgBoxStyle.Information, "Databases")
            Else
                MsgBox("That is not an import file", MsgBoxStyle.Information, "Import")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    Public Sub SaveTablestoXML(ds0 As DataSet, Optional USfilename As String = "", Optional DBname As String = "")
        modCommonAPI_model.mAPICommon.SaveTablestoXML(ds0, USfilename, DBname)
    End Sub

    ''' <summary>
    ''' Turns each Collection in cCond0 into a new "conduct" row, copying its items by position;
    ''' Collection items start at 1 while row items start at 0. Afterwards bundled is set to 0 and
    ''' drag to 1, overriding any positional values. A failing conductor is reported and skipped,
    ''' and the returned count includes only the rows that were added. An empty array still saves
    ''' and reloads, and returns 0.
    ''' </summary>
    Friend Function mAddConductorsToDB(cCond0() As Collection) As Short
        Dim ds0 As New DataSet
        Dim k As Short = 0
        Dim drToAdd As DataRow
        Try
            Dim xmlStruct As XmlReader
            xmlStruct = XmlReader.Create(clspnwmodel.PnWDB, New XmlReaderSettings)
            ds0.ReadXml(xmlStruct)
            xmlStruct.Close()
            Dim i As Short
            For i = 0 To cCond0.Count - 1
                Try
                    With ds0.Tables("conduct")
                        drToAdd = .NewRow
                        Dim nitems As Short = cCond0(i).Count
                        For ij As Short = 1 To nitems
                            drToAdd.Item(ij - 1) = cCond0(i)(ij)
                        Next
                        drToAdd("bundled") = 0
                        drToAdd("drag") = 1
                        .Rows.Add(drToAdd)
                    End With
                    k += 1
                Catch ex As Exception
                    MsgBox("Error in adding conductor" & vbCrLf & ex.Message, MsgBoxStyle.Information, "API")
                End Try
            Next
            ' Saving must come before the reload, because LoadDBsfromXML rebuilds the in-memory
            ' collections from the XML just written. Clearing first keeps the reload from stacking
            ' on the old entries.
            SaveTablestoXML(ds0)
            modCommonAPI_model.ClearCollections()
            modCommonAPI_model.LoadDBsfromXML(False)
            Return k
        Catch ex As Exception
            MsgBox("Error in adding conductor" & vbCrLf & ex.Message, MsgBoxStyle.Information, "API")
            Return k

        End Try

    End Function

    Public Shared Function AddPoleTypeIfNotThere(dr As DataRow) As Boolean
        Return modCommonAPI_model.mAPICommon.AddPoleTypeIfNotThere(dr)
    End Function
    Public Shared Function RetrievePoleTypeFromCollection(dt As DataTable, type1 As String) As DataRow
        Return modCommonAPI_model.mAPICommon.RetrievePoleTypeFromCollection(dt, type1)
    End Function

    ''' <summary>
    ''' Replaces the shared modTipLoad.XarmLoads with a new empty "xarmloads" table on every call,
    ''' so any rows it held are dropped. The default-value loop uses lower-case names;
    ''' DataColumnCollection lookup ignores case, so "ftx" finds "Ftx". Columns not in that list
    ''' default to DBNull.
    ''' </summary>
    Public Shared Sub XarmLoadsCreate()
        Try
            modTipLoad.XarmLoads = New DataTable
            modTipLoad.XarmLoads.TableName = "xarmloads"
            Dim aColumns() = {New DataColumn("unique", GetType(Long)),
                              New DataColumn("attht", GetType(Single)),
                              New DataColumn("Ftx", GetType(Single)),
                              New DataColumn("Fty", GetType(Single)),
                              New DataColumn("Num Conductors", GetType(Short)),
                              New DataColumn("WnX cond", GetType(Single)),
                              New DataColumn("WnY cond", GetType(Single)),
                              New DataColumn("windangle", GetType(Short)),
                              New DataColumn("verttension", GetType(Single)),
                              New DataColumn("cct direction", GetType(Short)),
                              New DataColumn("ID", GetType(String)),
                              New DataColumn("WnX plant", GetType(Single)),
                              New DataColumn("WnY plant", GetType(Single))}
            For Each col As DataColumn In aColumns
                modTipLoad.XarmLoads.Columns.Add(col)
            Next
            For Each kl In {"attht", "ftx", "fty", "wnx cond", "wny cond", "verttension", "wnx plant", "wny plant"}
                modTipLoad.XarmLoads.Columns(kl).DefaultValue = 0
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a new keyed collection holding a fresh CondParameters for each entry of CondDB_orig,
    ''' copying the listed fields one by one. The source is read with 1-based indexes. Fields not
    ''' listed keep their defaults in the copies. A duplicate Code makes Collection.Add throw; the
    ''' failing index is then reported and Nothing is returned.
    ''' </summary>
    Public Function ExtractCondsInfoFromCollection() As Collection
        Dim MyColl As New Collection
        Dim aCond2 As CondParameters
        Dim i As Short
        Try
            Dim nitems As Short = CondDB_orig.Count

            For i = 1 To nitems
                Dim aCond1 = CType(CondDB_orig.Item(i), CondParameters)
                aCond2 = New CondParameters
                With aCond1
                    aCond2.CSA = .CSA
                    aCond2.ExpCoeff = .ExpCoeff
                    aCond2.ModElast = .ModElast
                    aCond2.Mass = .Mass
                    aCond2.Diam = .Diam
                    aCond2.CBL = .CBL
                    aCond2.Code = .Code
                    aCond2.Name1 = .Name1
                    aCond2.Drag = .Drag
                    aCond2.Resistance = .Resistance
                    aCond2.TempCoeff = .TempCoeff
                    aCond2.Insulation = .Insulation
                    aCond2.SetName = .SetName
                    aCond2.Material = .Material
                    aCond2.StrandDiam = .StrandDiam
                    aCond2.NumStrands = .NumStrands
                    aCond2.Name2 = .Name2
                    aCond2.Bundled = .Bundled
                End With
                MyColl.Add(aCond2, aCond2.Code)
            Next
            Return MyColl
        Catch ex As Exception
            MsgBox("Error in item " & CStr(i) & vbCrLf & ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns codes from StructuresDB that pass the set filter. Temporary pole types from
    ''' StructuresDB_temp are appended only when a filter is given, so an empty filter lists
    ''' permanent types alone. If an exception occurs, the message is shown and the function returns
    ''' Nothing.
    ''' </summary>
    Public Function GetListOfPoleTypes(workingSetFilter As List(Of String)) As List(Of String)
        Dim aList1 As New List(Of String)
        Try
            aList1 = GetaList(StructuresDB, workingSetFilter)
            Dim aTempList As New List(Of String)
            If workingSetFilter.Count > 0 Then
                aTempList = GetaList(StructuresDB_temp, workingSetFilter)
            End If
            For Each st In aTempList
                aList1.Add(st)
            Next
            Return aList1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Public Function GetListOfConstructions(workingSetFilter As List(Of String)) As List(Of String)
        Return GetaList(clspnwmodel.ConstrDB, workingSetFilter)
    End Function
    ''' <summary>
    ''' Reads setName and code from each item through late binding, so every collection passed in
    ''' must hold items with both members. An empty filter accepts every item. Otherwise setName
    ''' must match one filter entry, ignoring case. A failure is reported and Nothing is returned.
    ''' </summary>
    Private Function GetaList(aColl As Collection, workingSetFilter As List(Of String)) As List(Of String)
        Dim aList1 As New List(Of String)
        Try
            For Each item In aColl
                If workingSetFilter.Count = 0 Or workingSetFilter.Contains(item.setName, StringComparer.OrdinalIgnoreCase) Then
                    aList1.Add(item.code)
                End If
            Next
            Return aList1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Public Function GetListOfPlant(workingSetFilter As List(Of String)) As List(Of String)
        Return GetaList(clspnwmodel.PlantDB, workingSetFilter)
    End Function
    Public Function GetListOfStays(workingSetFilter As List(Of String)) As List(Of String)
        Return GetaList(clspnwmodel.StaysDB, workingSetFilter)
    End Function
End Class
