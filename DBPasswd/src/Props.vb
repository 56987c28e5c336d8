Option Compare Text
Imports SQLconnect

''' <summary>
''' Props resolves the database password. The licence type read from the settings file decides the
''' source: a record in SQL or an encrypted file stored beside the database.
''' </summary>
Public Class Props
    ''' <summary>
    ''' DBpath is stored in mDBpath, which the misc1 module shares, so GetPasswordFromLocalFile
    ''' reads whatever path was set here.
    ''' </summary>
    Public Property DBpath As String
        Get
            Return mDBpath
        End Get
        Set(value As String)
            mDBpath = value
        End Set
    End Property

    Public ReadOnly Property CurrentPassword As String
        Get
            ' When the "licencetype" key is missing, the default 0 sends the call to the local
            ' file.
            Dim licence As Short = GetPnWOpt("misc", "licencetype", 0)
            Select Case licence
                Case 6  'license level
                    Return GetPasswordFromSQL()
                Case Else
                    Return GetPasswordFromLocalFile()

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Fetches the "password" field of the Security record whose purpose is "save to sql", then
    ''' closes the connection.
    ''' </summary>
    Private Function GetPasswordFromSQL() As String
        Try
            Dim sql As New SQLConnect.SQLconnect
            Dim pw As String = sql.ReadAnyRecord("Security", "purpose", "save to sql", "password")
            sql.CloseConnection()
            Return pw
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function GetPasswordFromLocalFile()
        ' The file must sit in the same folder as the database file.
        resfile = IO.Path.GetDirectoryName(mDBpath) & "\dbpassword.res"
        If IO.File.Exists(resfile) Then
            ' Clearing first stops keys left from an earlier read from making Add throw on
            ' duplicates.
            cl.Clear()
            Dim pw As String
            Using sr As New IO.StreamReader(resfile)
                pw = Decrypt(sr.ReadToEnd)
            End Using
            Dim lines As String() = Split(pw, vbCrLf)
            For Each line As String In lines
                If line.Length > 0 Then
                    ' The limit of 2 splits only at the first '=', so "password=a=b" yields key
                    ' "password" and value "a=b".
                    Dim pair As String() = line.Split(New Char() {"="c}, 2)
                    cl.Add(pair(0), pair(1))
                End If
            Next

            Return cl("password")
        Else
            ' A missing file gives this fixed text instead of an exception.
            Return "invalid attempt"
        End If
    End Function
End Class
