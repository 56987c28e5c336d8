' Loads, edits and saves the program's XML database, and builds in-memory tables for tip and
' cross-arm loads. Importing pole types and adding conductors both read the whole data set from
' clsBririRex.PnWDB and change one table. They then pass the data set to SaveTablestoXML, which
' stamps an info row and writes it back. AddPoleTypeIfNotThere works on the loaded structure
' collections and Poles_Table rather than the file. The module-level XarmLoads table is shared and
' only gets columns once XarmLoadsCreate runs. Option Compare Text makes the string comparisons
' with = below case-insensitive.
Option Compare Text

Imports System.Xml
Imports Structures
Imports PnWCommon2.GlobalFunctions.APIFormattingFunctions

Public Module CommonDataTables

    ''' <summary>
    ''' Shared across the module and assembly; it starts with no columns, so code that reads it
    ''' depends on XarmLoadsCreate having run first.
    ''' </summary>
    Friend XarmLoads As DataTable = New DataTable


    ''' <summary>
    ''' data table used in Getx routines
    ''' </summary>
    ''' <returns></returns>
    Function TipTable() As DataTable
        ' Column types are fixed here, so values written to the Single columns are converted on
        ' assignment and throw if they are not numeric.
        Dim TipColumnNames As DataColumn() = {New DataColumn("Include", GetType(Boolean)),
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
        New DataColumn("diam", GetType(Single))
        }

        ' A new table is built on each call, so every caller gets its own columns and rows.
        Dim dt1 As DataTable = New DataTable

        For Each DC As DataColumn In TipColumnNames
            dt1.Columns.Add(DC)
        Next

        ' Only weight and diam get defaults: a new row reads 0 in these two and DBNull in every
        ' other column until it is set.
        dt1.Columns("weight").DefaultValue = 0
        dt1.Columns("diam").DefaultValue = 0

        Return dt1

    End Function

    ''' <summary>
    ''' Imports pole types into the structures1 table from an INI file whose general/type key is
    ''' settingsFile, asking about each duplicate code, then saves and reports counts. Any
    ''' exception, including one rethrown by SaveTablestoXML, ends in a single Error importing
    ''' message.
    ''' </summary>
    Sub mImporttoDatabase(aFile As String)
        Dim WorkingSetDB As DataSet = New DataSet
        Dim l As String
        Dim k As Short
        Dim s1 As Short
        ' A replacement raises cReplaced and lowers cAdded by one, so the later increment leaves
        ' cAdded unchanged and it counts only new codes.
        Dim cAdded As Short = 0
        Dim cReplaced As Short = 0

        Try


            Dim inidata As New iniReader.Inireader(aFile)
            Dim sType As String = inidata.ReadString("general", "type")


            ' Under Option Compare Text any casing of settingsFile passes; any other value,
            ' including a missing key, only shows the not-an-import-file message.
            If sType = "settingsFile" Then

                Dim settings = New XmlReaderSettings()
                ' The whole database file is loaded so that SaveTablestoXML can write the edited
                ' data set back in full.
                Dim reader1 As XmlReader = XmlReader.Create(clsBririRex.PnWDB, settings)
                WorkingSetDB.ReadXml(reader1)
                reader1.Close()


                ' The string converts implicitly to Short, and a non-numeric value throws into the
                ' outer handler. Zero or less skips the loop but still saves and reports 0
                ' records.
                Dim istruct As Short = inidata.ReadString("general", "structures")
                If istruct > 0 Then

                    Dim pTable1 = WorkingSetDB.Tables("structures1")
                    Dim dr As DataRow

                    cAdded = 0
                    cReplaced = 0

                    ' Each structure owns 32 consecutive keys in the structures section: structure
                    ' k uses keys k*32+1 to k*32+32, so k = 1 reads keys 33 to 64.
                    For k = 0 To istruct - 1

                        dr = pTable1.NewRow

                        ' Cleared only when the user declines to replace an existing code, which
                        ' drops the whole row.
                        Dim validrow As Boolean = True
                        For s1 = 1 To 32
                            l = inidata.ReadString("structures", k * 32 + s1, "")
                            Debug.Print("k {0} s1 {1}", s1, l)

                            Select Case s1
                                ' Key 23 is a comma list of up to three limits. For 10,12,15,
                                ' limitnowind gets 10, limitwind1 gets 12, and limitwind2,
                                ' limitultimate and limitlong all get 15. With fewer fields the
                                ' indexing throws and the exception is swallowed, keeping the
                                ' fields already set.
                                Case 23
                                    Try
                                        Dim m() As String = l.Split(CChar(","))

                                        If m(0).Length > 0 Then dr.Item("limitnowind") = CSng(m(0))
                                        If m(1).Length > 0 Then dr.Item("limitwind1") = CSng(m(1))
                                        If m(2).Length > 0 Then
                                            dr.Item("limitwind2") = CSng(m(2))
                                            dr.Item("limitultimate") = CSng(m(2))
                                            dr.Item("limitlong") = CSng(m(2))
                                        End If


                                    Catch ex As Exception

                                    End Try

                                ' Only the third comma field is used, so 0,0,8 sets
                                ' limitultimatetrans to 8; a shorter list leaves it unset.
                                Case 24
                                    Try
                                        Dim m() As String = l.Split(CChar(","))
                                        If m(2).Length > 0 Then dr.Item("limitultimatetrans") = CSng(m(2))

                                    Catch ex As Exception
                                        Debug.Print(ex.Message)

                                    End Try

                                ' Follows the same rule as key 24, filling limitdownult from the
                                ' third field.
                                Case 25
                                    Try
                                        Dim m() As String = l.Split(CChar(","))
                                        If m(2).Length > 0 Then dr.Item("limitdownult") = CSng(m(2))

                                    Catch ex As Exception

                                    End Try
                                ' Only the exact value 1 turns geometry off; empty or any other
                                ' text sets it True.
                                Case 32
                                    If l = "1" Then
                                        dr.Item("geometry") = False
                                    Else
                                        dr.Item("geometry") = True
                                    End If

                                ' Under Option Compare Text, Y and YES also count; anything else,
                                ' including empty, gives False.
                                Case 29
                                    If l = "y" Or l = "yes" Then
                                        dr.Item("favourite") = True
                                    Else
                                        dr.Item("favourite") = False
                                    End If
                                Case 28
                                    dr.Item("remarks") = l
                                Case 30
                                    dr.Item("setName") = l
                                Case 31
                                    dr.Item("maxDevAngle") = l
                                ' Keys 2 to 22 map by position to columns 1 to 21, so the column
                                ' order of structures1 must match the key order.
                                Case 2 To 22
                                    dr.Item(s1 - 1) = l
                                Case 26, 27 '-- don't use these 
                                ' Key 1 is read first in each block, so the duplicate check runs
                                ' before other fields are filled and can abandon the row early.
                                Case 1
                                    Debug.Print("code " & l)
                                    ' Single quotes are doubled so that a code containing an
                                    ' apostrophe stays a valid filter literal.
                                    Dim eRow() As DataRow = WorkingSetDB.Tables("structures1").Select("code='" & l.Replace("'", "''") & "'")
                                    If eRow.Count > 0 Then
                                        Select Case MsgBox("Pole type " & l & " is already in the database." & vbCrLf & "Do you want to replace it?", vbYesNo, "Import")
                                            Case vbYes
                                                ' Only the first matching row is removed, and Exit
                                                ' For leaves the loop at once instead of iterating
                                                ' Rows after changing it.
                                                For Each Row As DataRow In WorkingSetDB.Tables("structures1").Rows
                                                    If Row("code") = l Then
                                                        WorkingSetDB.Tables("structures1").Rows.Remove(Row)
                                                        Exit For
                                                    End If
                                                Next

                                                cReplaced = cReplaced + 1
                                                cAdded = cAdded - 1



                                            Case vbNo
                                                validrow = False
                                                ' This exits the s1 loop, so the rest of this
                                                ' block's keys are not read and the row is never
                                                ' added.
                                                Exit For

                                        End Select
                                    End If
                                    ' Column 0 receives the code, after any old row with that code
                                    ' has been removed.
                                    dr.Item(s1 - 1) = l
                                Case Else

                            End Select
                        Next

                        If validrow Then
                            WorkingSetDB.Tables("structures1").Rows.Add(dr)
                            cAdded = cAdded + 1
                        End If
                    Next k

                End If

                ' No file name is passed, so the whole data set, structures1 included, is written
                ' back to the database file.
                SaveTablestoXML(WorkingSetDB)

                MsgBox("Import completed" & vbCrLf & cAdded.ToString & " records added" & vbCrLf & cReplaced.ToString & " records replaced", vbInformation, "Import")

                MsgBox("Data has been saved. You will need to restart the program" & vbCrLf & "in order to use the updated data", vbInformation, "Databases")

            Else
                MsgBox("That is not an import file", vbInformation, "Import")
            End If

        Catch ex As Exception

            MsgBox("Error importing" & vbCrLf & ex.Message, vbCritical, "Databases")


        End Try
    End Sub

    ''' <summary>
    ''' With StressStrain set and a USfilename given, the conductors table is removed from ds0
    ''' itself and written to USfilename, which must name an existing file. With the empty
    ''' default, the whole data set is written to the database file.
    ''' </summary>
    Sub SaveTablestoXML(ds0 As DataSet, Optional USfilename As String = "")
        Try


            '--create a copy of the DB xml file
            Dim TmpBase As String = System.IO.Path.GetTempFileName()
            ' GetTempFileName creates an empty file at TmpBase, and the database copy goes to that
            ' name with .xml appended. Both are deleted after a successful write.
            Dim TmpFile As String = TmpBase & ".xml"

            System.IO.File.Copy(clsBririRex.PnWDB, TmpFile)

            '-- add a row recording the date it was saved--
            Dim dtinfo As DataTable = New DataTable
            Dim dr As DataRow
            ' A present info table is emptied and reused, so after this the data set's info table
            ' holds one row with the save time.
            If ds0.Tables.Contains("info") Then
                dtinfo = ds0.Tables("info")
                dtinfo.Rows.Clear()
            Else
                ' The new column has no DataType set, so it defaults to String and lastsaved
                ' stores the time as text.
                dtinfo.TableName = "info"
                Dim dconfo As DataColumn = New DataColumn
                dconfo.ColumnName = "lastsaved"
                dtinfo.Columns.Add(dconfo)

                ds0.Tables.Add(dtinfo)
            End If

            dr = dtinfo.NewRow
            dr.Item("lastsaved") = Now
            dtinfo.Rows.Add(dr)

            '-- just for now, save the conductors table in a separate xml file

            If clsBririRex.StressStrain AndAlso USfilename <> "" Then
                Dim TmpUSfile As String = System.IO.Path.GetTempFileName() & ".xml"

                ' USfilename is copied first, so a missing file throws before ds0 is changed.
                System.IO.File.Copy(USfilename, TmpUSfile)

                Dim dtConductUS As DataTable = New DataTable

                ' The copy keeps the conductor rows for their own file once the table has been
                ' removed from ds0.
                dtConductUS = ds0.Tables("conductors").Copy

                ds0.Tables.Remove("conductors")
                ds0.WriteXml(clsBririRex.PnWDB, XmlWriteMode.WriteSchema)
                dtConductUS.WriteXml(USfilename, XmlWriteMode.WriteSchema)

            Else
                ds0.WriteXml(clsBririRex.PnWDB, XmlWriteMode.WriteSchema)

            End If

            System.IO.File.Delete(TmpFile)
            System.IO.File.Delete(TmpBase)

        Catch ex As Exception
            ' The exception is rethrown after the message, so the caller's handler also runs; in
            ' mImporttoDatabase and mAddConductorsToDB that shows a second message.
            MsgBox("Error in DB save" & vbCrLf & ex.Message, vbInformation, "DB")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each pass of the loop appends one character picked at random from the list, and the loop
    ''' stops once the length equals lenStr.
    ''' </summary>
    Private Function GenerateRandomString(Optional lenStr As Integer = 20,
                                      Optional upper As Boolean = False) As String

        Dim rand As New System.Random

        Dim numbers() As Char = "abcdefghighlmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789".ToCharArray ' allowed chars
        Dim builder As New System.Text.StringBuilder

        Do
            builder.Append(numbers(rand.Next(0, numbers.Length)))
        Loop While (builder.Length <> lenStr)
        Debug.WriteLine(builder.Length)
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Appends each Collection in cCond0 as a row of the conduct table, saves the database, then
    ''' rebuilds the in-memory collections. Returns the number of rows added.
    ''' </summary>
    Public Function mAddConductorsToDB(cCond0() As Collection) As Short
        Dim numAdded As Short = 0
        Dim ds1 As DataSet = New DataSet
        Dim dr1 As DataRow
        Dim dt1 As DataTable

        Try
            Dim reader1 As XmlReader = XmlReader.Create(clsBririRex.PnWDB, New XmlReaderSettings())
            ds1.ReadXml(reader1)
            reader1.Close()


            ' A conductor that fails shows a message and is not counted, and the remaining
            ' conductors are still added.
            For k As Short = 0 To cCond0.Count - 1
                Try

                    dt1 = ds1.Tables("conduct")
                    dr1 = dt1.NewRow

                    ' Collection items are 1-based and columns 0-based, so item ck goes to column
                    ' ck-1. With three items only columns 0 to 2 are filled; more items than
                    ' columns throw and skip that conductor.
                    For ck As Short = 1 To cCond0(k).Count
                        dr1.Item(ck - 1) = cCond0(k).Item(ck)

                    Next

                    ' These are set after the positional copy, so they override whatever the
                    ' collection placed in those columns.
                    dr1.Item("bundled") = 0
                    dr1.Item("drag") = 1

                    dt1.Rows.Add(dr1)
                    dt1 = Nothing
                    numAdded = numAdded + 1

                Catch ex As Exception
                    MsgBox("Error in adding conductor" & vbCrLf & ex.Message, vbInformation, "API")
                End Try

            Next

            ' Clearing and reloading after the save makes the program's collections match the file
            ' just written.
            SaveTablestoXML(ds1)
            ClearCollections()
            LoadDBsFromXML_reload()

            mAddConductorsToDB = numAdded

        Catch ex As Exception
            MsgBox("Error in adding conductor" & vbCrLf & ex.Message, vbInformation, "API")
            ' The count so far is returned even when saving or reloading failed.
            mAddConductorsToDB = numAdded
        End Try

    End Function

    ''' <summary>
    ''' Returns False if a structure with the same code is already loaded or on any error. Returns
    ''' True after adding the row to the structure collection and to Poles_Table.
    ''' </summary>
    Function AddPoleTypeIfNotThere(dr As DataRow) As Boolean
        'add pole type to CollStructures if it's not already in there
        'aside from returning true or false, why?
        'add to poles table in pnwoptions
        Try


            Dim pt As StructParameters
            ' The loop indexes StructuresDB from 1, and the code comparison is case-insensitive
            ' under Option Compare Text.
            For k As Short = 1 To clsBririRex.StructuresDB.Count

                pt = clsBririRex.StructuresDB(k)
                If pt.code = dr("code") Then
                    Return False
                End If
            Next

            mAPICommon.AddPoleTypetoCollection(dr, modDBs.StructuresDB, modDBs.StructuresDB_orig)
            MsgBox("Pole Type " & dr("code") & " was added to the database" & vbCrLf & "for this instance of Poles 'n' Wires", MsgBoxStyle.Information, "Open")

            ' This runs after the confirmation message, so a failure here still returns False
            ' through the handler.
            clsBririRex.Poles_Table.Rows.Add(dr)

            Return True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' structure to hold factors for Xarm
    ''' loads are per wind direction, so need to calc multiple time depending on number of wind angles
    ''' </summary>
    Public Structure loadsByWindAngle
        Public xForce As Single
        Public yForce As Single

        Public xForceWOStay As Single
        Public yForceWOStay As Single
        Public xWindOnStructure As Single
        Public yWindOnStructure As Single
        Public xWindOnStructureCust As Single
        Public yWindOnStructureCust As Single
        Public xWindOnStructureMaint As Single
        Public yWindOnStructureMaint As Single
        Public xPlantLoad_MWL As Single
        Public yPlantLoad_MWL As Single
        Public xPlantLoad_maint As Single
        Public yPlantLoad_maint As Single
        Public xPlantLoad_cust As Single
        Public yPlantLoad_cust As Single
        Public xPlantLoad As Single
        Public yPlantLoad As Single
        Public resultantAngle As Single
        Public download As Single
        Public downloadCond_MWL As Single
        Public downloadCond_maint As Single
        Public downloadCond_cust As Single
        Public downloadCond As Single
        Public xStayLoad As Single
        Public yStayLoad As Single
        Public xCondLoad As Single
        Public yCondLoad As Single
        Public xCrossArmLoad_MWL As Single
        Public yCrossArmLoad_MWL As Single
        Public xCrossArmLoad As Single
        Public yCrossArmLoad As Single
        Public xInsulatorLoad As Single
        Public yInsulatorLoad As Single
        Public xDeadWtVertPole As Single
        Public yDeadWtVertPole As Single
        Public xDeadWtVertCond As Single
        Public yDeadWtVertCond As Single
        Public xBrokenCondLoad As Single
        Public yBrokenCondLoad As Single
        Public xMaintLoad As Single
        Public yMaintLoad As Single
        Public xWindSpan_MWL As Single
        Public yWindSpan_MWL As Single
        Public xWindSpan_Cust As Single
        Public yWindSpan_Cust As Single
        Public xWindSpan As Single
        Public yWindSpan As Single
        Public xWindSpanMaint As Single
        Public yWindSpanMaint As Single
        Public xFtMWL As Single
        Public yFtMWL As Single
        Public xFtCust As Single
        Public yFtCust As Single
        Public yFt As Single
        Public xFt As Single
        Public xMWL1 As Single
        Public xMWL2 As Single
        Public yMWL1 As Single
        Public yMWL2 As Single
        Public xFCL As Single
        Public yFCL As Single
        Public xMWL1stayed As Single
        Public yMWL1stayed As Single
        Public xFb As Single
        Public yFb As Single
        Public Gc As Single
        Public Gs As Single
        Public xFtmaint As Single
        Public yFtmaint As Single
        Public downloadMaint As Single
        Public bOvertension As Boolean
        ''' <summary>
        ''' Because this is a reference field, copies of the structure share the same Collection,
        ''' and Clear leaves it as it is.
        ''' </summary>
        Public OverTensioned As Collection
        ''' <summary>
        ''' Zeroes the numeric fields and resets bOvertension, so one value can be reused for the
        ''' next wind angle.
        ''' </summary>
        Public Sub Clear()
            Me.xForce = 0
            Me.yForce = 0

            Me.xForceWOStay = 0
            Me.yForceWOStay = 0
            Me.xWindOnStructure = 0
            Me.yWindOnStructure = 0
            Me.xWindOnStructureCust = 0
            Me.yWindOnStructureCust = 0
            Me.xWindOnStructureMaint = 0
            Me.yWindOnStructureMaint = 0
            Me.xPlantLoad_MWL = 0
            Me.yPlantLoad_MWL = 0
            Me.xPlantLoad_maint = 0
            Me.yPlantLoad_maint = 0
            Me.xPlantLoad_cust = 0
            Me.yPlantLoad_cust = 0

            Me.xPlantLoad = 0
            Me.yPlantLoad = 0
            Me.resultantAngle = 0
            Me.download = 0
            Me.downloadCond_MWL = 0
            Me.downloadCond_maint = 0
            Me.downloadCond_cust = 0
            Me.downloadCond = 0
            Me.xStayLoad = 0
            Me.yStayLoad = 0
            Me.xCondLoad = 0
            Me.yCondLoad = 0
            Me.xCrossArmLoad_MWL = 0
            Me.yCrossArmLoad_MWL = 0
            Me.xCrossArmLoad = 0
            Me.yCrossArmLoad = 0
            Me.xInsulatorLoad = 0
            Me.yInsulatorLoad = 0
            Me.xDeadWtVertPole = 0
            Me.yDeadWtVertPole = 0
            Me.xDeadWtVertCond = 0
            Me.yDeadWtVertCond = 0
            Me.xBrokenCondLoad = 0
            Me.yBrokenCondLoad = 0
            Me.xMaintLoad = 0
            Me.yMaintLoad = 0
            Me.xWindSpan_MWL = 0
            Me.yWindSpan_MWL = 0
            Me.xWindSpan_Cust = 0
            Me.yWindSpan_Cust = 0
            Me.xWindSpan = 0
            Me.yWindSpan = 0
            Me.xWindSpanMaint = 0
            Me.yWindSpanMaint = 0
            Me.xFtMWL = 0
            Me.yFtMWL = 0
            Me.xFtCust = 0
            Me.yFtCust = 0

            Me.yFt = 0
            Me.xFt = 0
            Me.xMWL1 = 0
            Me.xMWL2 = 0
            Me.yMWL1 = 0
            Me.yMWL2 = 0
            Me.xFCL = 0
            Me.yFCL = 0
            Me.xMWL1stayed = 0
            Me.yMWL1stayed = 0

            Me.xFb = 0
            Me.yFb = 0


            Me.Gc = 0
            Me.Gs = 0
            Me.xFtmaint = 0
            Me.yFtmaint = 0
            Me.downloadMaint = 0
            Me.bOvertension = False

        End Sub
    End Structure


    ''' <summary>
    ''' Adds the cross-arm load columns to the shared XarmLoads table the first time it runs; later
    ''' calls find the columns present and change nothing.
    ''' </summary>
    Friend Sub XarmLoadsCreate()
        Try


            If XarmLoads.Columns.Count <= 0 Then

                Dim XarmColumns As DataColumn() = {
                New DataColumn("unique", GetType(Long)),
                New DataColumn("attht", GetType(Single)),
                New DataColumn("Ftx", GetType(Single)),
                New DataColumn("Fty", GetType(Single)),
                New DataColumn("Num Conductors", GetType(Single)),
                New DataColumn("WnX", GetType(Single)),
                New DataColumn("WnY", GetType(Single)),
                New DataColumn("windangle", GetType(Short))
                }


                For Each DC As DataColumn In XarmColumns
                    XarmLoads.Columns.Add(DC)
                Next

                ' AutoIncrement numbers each added row from DataColumn's default seed of 0 and
                ' step of 1, so rows need no value for unique.
                XarmLoads.Columns("unique").AutoIncrement = True

                XarmLoads.TableName = "xarmloads"
                ' Lookup by column name ignores case when only one column matches, so ftx, fty,
                ' wnx and wny resolve to Ftx, Fty, WnX and WnY. Num Conductors and windangle get
                ' no default and stay DBNull unless set.
                XarmLoads.Columns("attht").DefaultValue = 0
                XarmLoads.Columns("ftx").DefaultValue = 0
                XarmLoads.Columns("fty").DefaultValue = 0
                XarmLoads.Columns("wnx").DefaultValue = 0
                XarmLoads.Columns("wny").DefaultValue = 0

            End If


        Catch ex As Exception
            ' Errors are reported with the current method's name as the title and are not
            ' rethrown.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


End Module
