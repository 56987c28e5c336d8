' Converts an older Access database into the XML data file used by the newer release, and also
' moves settings from an old INI file into a JSON-formatted settings file. Loadupxmls reads each
' wanted table through the Jet OLE DB provider. It rebuilds each table with renamed, added and
' retyped columns, and writes all of them to one XML file with an inline schema. ImportTheFile
' walks Module1.TheList and sends each value it reads to SetPnWOpt, which reads, updates and
' rewrites the whole settings file for every key. Option Compare Text makes every string `=` and
' Select Case test in this file case-insensitive.
Option Compare Text
Imports System.IO
Imports System.Data.OleDb
Public Class Form1

    Dim ds11 As New DataSet
    Dim cn As OleDbConnection
    Dim cmd As OleDbCommand
    Dim dr As OleDbDataReader
    Dim dt As DataTable

    ''' <summary>
    ''' Fills in default paths: the source database on drive C and the output XML under the
    ''' machine-wide application data folder.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox2.Text = "c:\polesnwires\pnw.mdb"
        Dim pnwPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires"
        TextBox3.Text = pnwPath & "\pnwdata.xml"
        Me.Label3.Text = "This tool migrates the version 6 Poles 'n' Wires database file " & _
                         "to the format required by version 7. " & _
                         "Default file name and locations are entered below. " & _
                         "Edit if necessary then click Process File."
    End Sub

    ''' <summary>
    ''' Copies seven named tables from the source database into a new DataSet and writes it as XML.
    ''' A bad record is reported and skipped without stopping the run, while any other failure stops
    ''' the whole run and writes no file.
    ''' </summary>
    Private Sub Loadupxmls()
        Dim tableName As String
        Dim col As DataColumn
        Dim dr1 As DataRow
        Try
            Dim fi As New IO.FileInfo(TextBox2.Text)
            ' Clearing the read-only attribute also throws if the database file does not exist,
            ' which the outer Catch reports.
            fi.IsReadOnly = False
            cn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox2.Text & ";mode=share deny none")
            cn.Open()

            Dim dataSet As New DataSet
            Dim schema As DataTable
            Dim col1 As DataColumn = New DataColumn
            Dim col2 As DataColumn
            Dim t1 As DataTable
            Dim da As OleDbDataAdapter
            Dim ds1 As DataSet
            Dim good As Single
            Dim ds1col As DataColumn = New DataColumn
            ' The restriction array filters on catalog, schema, table name and table type, so only
            ' user tables of type "TABLE" are listed, not system tables or views.
            schema = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            For i As Integer = 0 To schema.Rows.Count - 1
                tableName = schema.Rows(i).Item("TABLE_NAME").ToString()
                Select Case tableName
                    ' Under Option Compare Text these names match regardless of case. Every other
                    ' table is ignored.
                    Case "conduct", "constructions", "materials",
                        "polemountedplant", "poles", "soilconditions", "structures1"
                        da = New OleDbDataAdapter("select * from " & tableName, cn)
                        ds1 = New DataSet
                        da.Fill(ds1)
                        t1 = New DataTable
                        t1.TableName = tableName
                        For Each col In ds1.Tables(0).Columns
                            ' A DataColumn built from a name alone has type String, so copied
                            ' values are stored as text unless a case below sets a type.
                            col2 = New DataColumn(col.ColumnName)
                            Select Case col2.ColumnName
                                Case "staywire", "favourite"
                                    col2.DataType = GetType(Boolean)
                                Case "code", "name"
                                    ' A duplicate or missing code/name makes t1.Rows.Add throw a
                                    ' constraint error, which the per-record Catch reports before
                                    ' skipping that row.
                                    col2.Unique = True
                                    col2.AllowDBNull = False
                                Case Else
                                    If ds1.Tables(0).Rows.Count > 1 AndAlso Single.TryParse(ds1.Tables(0).Rows(1)(col2.ColumnName).ToString, good) Then
                                    End If
                            End Select
                            t1.Columns.Add(col2)
                        Next col
                        Select Case tableName
                            Case "conduct"
                                col1.ColumnName = "bundled"
                                col1.DataType = GetType(Boolean)
                                col1.DefaultValue = False
                                t1.Columns.Add(col1)
                                ' A DataColumn can belong to only one DataTable, so a new instance
                                ' is created before each further Add.
                                col1 = New DataColumn
                                col1.ColumnName = "drag"
                                col1.DataType = GetType(Single)
                                col1.DefaultValue = 1
                                t1.Columns.Add(col1)
                            Case "structures1"
                                Dim limitvalues = {"limitultimatetrans", "limitdownult", "limitultimate",
                                          "limitwind2", "limitwind1", "limitnowind"}
                                For Each a In limitvalues
                                    col1 = New DataColumn
                                    col1.ColumnName = a
                                    col1.DataType = GetType(Single)
                                    col1.DefaultValue = 0
                                    t1.Columns.Add(col1)
                                    ' Each column is inserted directly after limitUplift, so the
                                    ' last one added ends up nearest. The final order after
                                    ' limitUplift is limitnowind, limitwind1, limitwind2,
                                    ' limitultimate, limitdownult, limitultimatetrans. If there is
                                    ' no limitUplift column, the outer Catch ends the run.
                                    col1.SetOrdinal(t1.Columns("limitUplift").Ordinal + 1)
                                Next
                            ' The match is case-insensitive, so the lower-case tables "poles" and
                            ' "materials" also rename Name to code here.
                            Case "Poles", "Materials"
                                t1.Columns("Name").ColumnName = "code"
                            Case "constructions"
                                If t1.Columns.Contains("graphic") Then
                                    t1.Columns("graphic").ColumnName = "filename"
                                Else
                                    col1 = New DataColumn
                                    col1.ColumnName = "filename"
                                    col1.DataType = GetType(String)
                                    col1.DefaultValue = ""
                                    t1.Columns.Add(col1)
                                End If
                        End Select
                        For Each dr As DataRow In ds1.Tables(0).Rows
                            dr1 = t1.NewRow
                            Try
                                For Each ds1col In ds1.Tables(0).Columns
                                    Select Case ds1col.ColumnName
                                        Case "staywire", "favourite", "bundled"
                                            If Not IsDBNull(dr(ds1col.ColumnName)) Then
                                                ' Case-insensitive, so "Yes", "Y" and "y" all become
                                                ' True. Any other text becomes False.
                                                If ((dr(ds1col.ColumnName) = "yes") Or (dr(ds1col.ColumnName) = "y")) Then
                                                    dr1(ds1col.ColumnName) = True
                                                Else
                                                    dr1(ds1col.ColumnName) = False
                                                End If
                                            Else
                                                dr1(ds1col.ColumnName) = False    'if null set to false
                                            End If
                                        Case "geometry"
                                            Try
                                                ' A null or zero value becomes True. Text that
                                                ' cannot be compared with 0, such as spaces, throws
                                                ' and also becomes True.
                                                If IsDBNull(dr(ds1col.ColumnName)) OrElse dr(ds1col.ColumnName) = 0 Then
                                                    dr1(ds1col.ColumnName) = True
                                                Else
                                                    dr1(ds1col.ColumnName) = False
                                                End If
                                            Catch ex As Exception
                                                'if in doubt ie spaces allow
                                                dr1(ds1col.ColumnName) = True
                                            End Try
                                        Case "limitlong"
                                            ' The text is split on commas. For example, "5,3,2"
                                            ' sets limitnowind=5, limitwind1=3, limitwind2=2 and
                                            ' limitultimate=2. With fewer than three parts, the
                                            ' index error goes to the per-record Catch and the
                                            ' record is skipped.
                                            Dim j As String = dr(ds1col.ColumnName)
                                            Dim u() = j.Split(",")
                                            If u(0).Length > 0 Then
                                                dr1("limitnowind") = u(0)
                                            End If
                                            If u(1).Length > 0 Then
                                                dr1("limitwind1") = u(1)
                                            End If
                                            If u(2).Length > 0 Then
                                                dr1("limitwind2") = u(2)
                                            End If
                                            If u(2).Length > 0 Then
                                                dr1("limitultimate") = u(2)
                                            End If
                                        Case "limittrans"
                                            ' This has its own Try, so a value with fewer than
                                            ' three parts leaves limitultimatetrans at its default
                                            ' of 0 and keeps the record.
                                            Try
                                                Dim j As String = dr(ds1col.ColumnName)
                                                Dim u() = j.Split(",")
                                                If u(2).Length > 0 Then
                                                    dr1("limitultimatetrans") = u(2)
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        Case "limitdownload"
                                            Dim j As String = dr(ds1col.ColumnName)
                                            Dim u() = j.Split(",")
                                            If u(2).Length > 0 Then
                                                dr1("limitdownult") = u(2)
                                            End If
                                        Case "Name"
                                            dr1("code") = dr(ds1col.ColumnName)
                                        Case "attachOutreach", "attachHt"
                                            ' Commas in these list values are replaced with
                                            ' semicolons. For example, "1.2,3.4" becomes
                                            ' "1.2;3.4".
                                            dr1(ds1col.ColumnName) = dr(ds1col.ColumnName).ToString.Replace(",", ";")
                                        Case "defheight"
                                            If tableName = "structures1" Then
                                                ' This uses values already copied into dr1, so
                                                ' deflength and defsunk1 must come before defheight
                                                ' in the source columns. For example, 11 − 1.8 gives
                                                ' 9.2.
                                                dr1(ds1col.ColumnName) = Math.Round(dr1("deflength") - dr1("defsunk1"), 3)
                                            End If
                                        Case "graphic"
                                            dr1("filename") = dr(ds1col.ColumnName)
                                        Case Else
                                            dr1(ds1col.ColumnName) = dr(ds1col.ColumnName)
                                    End Select
                                Next ds1col
                                ' Rows with no code are dropped without a message, and no
                                ' constraint check is made on them.
                                If Not IsDBNull(dr1("code")) AndAlso dr1("code").ToString.Length > 0 Then
                                    t1.Rows.Add(dr1)
                                End If
                            Catch ex As Exception
                                MsgBox("Error migrating data for table " & tableName & vbCrLf & "code " & dr1("code") & vbCrLf & "field " & ds1col.ColumnName & vbCrLf & "This record has not been migrated", MsgBoxStyle.Information, "Migrate")
                            End Try

                        Next dr
                        ' The table joins the output DataSet only after all its rows are
                        ' processed.
                        dataSet.Tables.Add(t1)

                    Case Else

                End Select
            Next i
            cn.Close()
            ' WriteSchema embeds the XSD, so column types, defaults and the unique constraints
            ' survive when the file is read back.
            dataSet.WriteXml(TextBox3.Text, XmlWriteMode.WriteSchema)
            MsgBox("Process has finished", MsgBoxStyle.Information, "Migrate")
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            MsgBox("An error has occurred" & vbCrLf & "table: " & tableName & ", field: " & If(col Is Nothing, "", col.ColumnName) & ", " & If(dr1 Is Nothing, "", dr1("code")) & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Migrate")
        End Try

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Loadupxmls()
    End Sub

    ''' <summary>
    ''' Lets the user pick an old .ini options file. Its path goes into txtOpt1 for Button1_Click to
    ''' use.
    ''' </summary>
    Private Sub btnBr_Click(sender As Object, e As EventArgs) Handles btnBr.Click
        With Open1
            .Filter = "*.ini|*.ini"
            .ShowDialog()
            txtOpt1.Text = .FileName
        End With
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ImportTheFile(txtOpt1.Text)
            MsgBox("Options processed", MsgBoxStyle.Information, "Migrate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Options")
        End Try

    End Sub

    ''' <summary>
    ''' Each non-empty TheList entry with exactly five comma-separated fields maps one old INI key
    ''' to one new setting. Field 0 is the target section, field 1 the target key, field 3 the old
    ''' section suffix and field 4 the old key. For example, "units,len,x,general,length" reads
    ''' "length" from section "options_general" and stores it as units/len. Entries with any other
    ''' field count are skipped.
    ''' </summary>
    Sub ImportTheFile(asf As String)
        Dim mini = New IniFile(asf)
        For Each item In Module1.TheList
            If item.Length > 0 Then
                Dim sub1() = item.Split(",")
                If sub1.Length = 5 Then
                    Dim sect, value As String
                    ' "p" or "P" (case-insensitive) chooses the first prefix, and any other value
                    ' chooses "options_".
                    If sub1(2) = "p" Then
                        sect = "polesnwires_"
                    Else
                        sect = "options_"
                    End If
                    sect = sect & sub1(3)
                    value = mini.GetString(sect, sub1(4), "")
                    SetPnWOpt(sub1(0), sub1(1), value)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Despite the .ini name, the settings file holds JSON. Each call reads the whole file, sets
    ''' one key, and overwrites the file. A missing section is created as an empty dictionary first.
    ''' </summary>
    Private Function SetPnWOpt(sect As String, key As String, value As String) As Boolean
        Try
            Dim fileS As String = Module1.path1 & "pnw.ini"
            Dim reader As New IO.StreamReader(fileS)
            Dim settingsString As String = reader.ReadToEnd
            reader.Close()
            ' DeserializeObject returns a dictionary for a JSON object, and the member calls below
            ' are late-bound on it.
            Dim inisettings = New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(settingsString)
            If Not inisettings.ContainsKey(sect) Then
                inisettings(sect) = New Dictionary(Of String, String)
            End If
            inisettings(sect)(key) = value
            Dim savedList = New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(inisettings)
            ' False overwrites the file rather than appending to it, so the written JSON replaces
            ' the old contents completely.
            Dim wstring As New IO.StreamWriter(fileS, False) 'false to not append
            wstring.Write(savedList)
            wstring.Close()
            Return True
        Catch ex2 As KeyNotFoundException
            'no options so no reason to set
        Catch ex As Exception
            MsgBox("Set PnW Option error" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Poles 'n' Wires")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads one value from the same JSON settings file. It returns 0 when the section or key is
    ''' absent, and other errors reach the caller.
    ''' </summary>
    Function GetPnWOpt(sect As String, key As String)
        Try
            Dim fileS As String = Module1.path1 & "pnw.ini"
            Dim reader As New IO.StreamReader(fileS)
            Dim settingsString As String = reader.ReadToEnd
            reader.Close()
            Dim inisettings = New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(settingsString)
            Dim value = inisettings(sect)(key)
            Return value
        Catch ex2 As KeyNotFoundException
            Return 0
        End Try
    End Function

End Class
