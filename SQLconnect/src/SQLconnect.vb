''' <summary>
''' The program's own data store on MariaDB/MySQL, used when misc/licencetype is 6. The server is
''' named in section "sql" of pnw.ini in the data folder (keys server, port, database, user,
''' password); a missing file, section or key takes the default, which points at this machine.
''' Each member opens the connection and closes it again, so callers that never call
''' CloseConnection leave nothing open. Errors reach the caller.
''' </summary>
Public Class SQLconnect
    Private Const OptionsTable As String = "options"
    Private con As MySqlConnection

    Public Sub New()
        Dim sect As Dictionary(Of String, Object) = Nothing
        Try
            Dim fname As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires\pnw.ini"
            Dim sr As New IO.StreamReader(fname)
            Dim userSettings As String = sr.ReadToEnd
            sr.Close()
            Dim userObjects As Object = New JavaScriptSerializer().DeserializeObject(userSettings)
            sect = userObjects("sql")
        Catch ex As Exception
            'no file or no section: the defaults below
        End Try

        Dim csb As New MySqlConnectionStringBuilder
        csb.Server = SqlOpt(sect, "server", "localhost")
        csb.Port = CUInt(SqlOpt(sect, "port", 3306))
        csb.Database = SqlOpt(sect, "database", "pnwdata")
        csb.UserID = SqlOpt(sect, "user", "pnw")
        csb.Password = SqlOpt(sect, "password", "")
        con = New MySqlConnection(csb.ConnectionString)
    End Sub

    Private Function SqlOpt(sect As Dictionary(Of String, Object), key As String, Def As Object) As Object
        If sect IsNot Nothing AndAlso sect.ContainsKey(key) Then Return sect(key)
        Return Def
    End Function

    ''' <summary>
    ''' A name quoted as a MySQL identifier.
    ''' </summary>
    Private Function Q(name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function

    Public Sub CloseConnection()
        con.Close()
    End Sub

    ''' <summary>
    ''' Every table of the database as a DataTable of the same name, except the options table,
    ''' which ReadOptions and WriteOptionToSQL keep (a dataset saved later must not put back old options).
    ''' </summary>
    Public Function ReadTableTables() As DataSet
        Dim ds As New DataSet
        Try
            con.Open()
            Dim names As New List(Of String)
            Using cmd As New MySqlCommand("SHOW TABLES", con), rd = cmd.ExecuteReader
                While rd.Read
                    names.Add(rd.GetString(0))
                End While
            End Using
            For Each name In names
                If name <> OptionsTable Then
                    Using da As New MySqlDataAdapter("SELECT * FROM " & Q(name), con)
                        da.Fill(ds, name)
                    End Using
                End If
            Next
        Finally
            con.Close()
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Each DataTable goes to the table of its name: the table is made when absent and given the
    ''' columns it lacks (MySQL commits on each of these, so they come first), then in one
    ''' transaction its rows are replaced by the DataTable's current rows.
    ''' </summary>
    Public Sub WriteDatatablesToSQL(ds As DataSet)
        Try
            con.Open()
            For Each dt As DataTable In ds.Tables
                Dim have As New List(Of String)
                Using cmd As New MySqlCommand("SELECT column_name FROM information_schema.columns WHERE table_schema = DATABASE() AND table_name = @t", con)
                    cmd.Parameters.AddWithValue("@t", dt.TableName)
                    Using rd = cmd.ExecuteReader
                        While rd.Read
                            have.Add(rd.GetString(0).ToLower)
                        End While
                    End Using
                End Using
                Dim sql As String
                If have.Count = 0 Then
                    sql = "CREATE TABLE " & Q(dt.TableName) & " (" & String.Join(", ", dt.Columns.Cast(Of DataColumn).Select(Function(c) Q(c.ColumnName) & " " & SqlType(c.DataType))) & ")"
                Else
                    Dim missing = dt.Columns.Cast(Of DataColumn).Where(Function(c) Not have.Contains(c.ColumnName.ToLower))
                    If Not missing.Any Then Continue For
                    sql = "ALTER TABLE " & Q(dt.TableName) & " " & String.Join(", ", missing.Select(Function(c) "ADD COLUMN " & Q(c.ColumnName) & " " & SqlType(c.DataType)))
                End If
                Using cmd As New MySqlCommand(sql, con)
                    cmd.ExecuteNonQuery()
                End Using
            Next

            Using tr = con.BeginTransaction
                For Each dt As DataTable In ds.Tables
                    Using cmd As New MySqlCommand("DELETE FROM " & Q(dt.TableName), con, tr)
                        cmd.ExecuteNonQuery()
                    End Using
                    Dim cols = dt.Columns.Cast(Of DataColumn).ToList
                    Dim sql = "INSERT INTO " & Q(dt.TableName) & " (" & String.Join(", ", cols.Select(Function(c) Q(c.ColumnName))) &
                              ") VALUES (" & String.Join(", ", cols.Select(Function(c) "@p" & c.Ordinal)) & ")"
                    Using cmd As New MySqlCommand(sql, con, tr)
                        For Each dr As DataRow In dt.Select() 'current rows, none deleted
                            cmd.Parameters.Clear()
                            For Each c In cols
                                cmd.Parameters.AddWithValue("@p" & c.Ordinal, dr(c))
                            Next
                            cmd.ExecuteNonQuery()
                        Next
                    End Using
                Next
                tr.Commit()
            End Using
        Finally
            con.Close()
        End Try
    End Sub

    Private Function SqlType(t As Type) As String
        Select Case t.Name
            Case "Boolean" : Return "TINYINT(1)"
            Case "Byte", "Int16", "Int32" : Return "INT"
            Case "Int64" : Return "BIGINT"
            Case "Single" : Return "FLOAT"
            Case "Double" : Return "DOUBLE"
            Case "Decimal" : Return "DECIMAL(38,10)"
            Case "DateTime" : Return "DATETIME(6)"
            Case "Byte[]" : Return "LONGBLOB"
            Case Else : Return "LONGTEXT"
        End Select
    End Function

    Private Sub MakeOptionsTable()
        Using cmd As New MySqlCommand("CREATE TABLE IF NOT EXISTS " & Q(OptionsTable) & " (section VARCHAR(100) NOT NULL, `key` VARCHAR(100) NOT NULL, value TEXT, PRIMARY KEY (section, `key`))", con)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The options as "section_key" → value, as LoadOpts keys them.
    ''' </summary>
    Public Function ReadOptions() As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        Try
            con.Open()
            MakeOptionsTable()
            Using cmd As New MySqlCommand("SELECT section, `key`, value FROM " & Q(OptionsTable), con), rd = cmd.ExecuteReader
                While rd.Read
                    d(rd.GetString(0) & "_" & rd.GetString(1)) = Convert.ToString(rd(2))
                End While
            End Using
        Finally
            con.Close()
        End Try
        Return d
    End Function

    Public Sub WriteOptionToSQL(sect As String, key As String, value As String)
        Try
            con.Open()
            MakeOptionsTable()
            Using cmd As New MySqlCommand("INSERT INTO " & Q(OptionsTable) & " (section, `key`, value) VALUES (@s, @k, @v) ON DUPLICATE KEY UPDATE value = @v", con)
                cmd.Parameters.AddWithValue("@s", sect)
                cmd.Parameters.AddWithValue("@k", key)
                cmd.Parameters.AddWithValue("@v", value)
                cmd.ExecuteNonQuery()
            End Using
        Finally
            con.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The value of column retColumn in the first row of aTable whose column keyColumn equals
    ''' keyValue; "" when there is no such row or the value is null.
    ''' </summary>
    Public Function ReadAnyRecord(aTable As String, keyColumn As String, keyValue As String, retColumn As String) As String
        Try
            con.Open()
            Using cmd As New MySqlCommand("SELECT " & Q(retColumn) & " FROM " & Q(aTable) & " WHERE " & Q(keyColumn) & " = @v LIMIT 1", con)
                cmd.Parameters.AddWithValue("@v", keyValue)
                Return Convert.ToString(cmd.ExecuteScalar)
            End Using
        Finally
            con.Close()
        End Try
    End Function
End Class
