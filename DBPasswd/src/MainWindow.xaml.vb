Option Compare Text
Imports DBPasswd.misc1
Imports DBPasswd.modEncry

''' <summary>
''' The password file sits beside the database. Loaded sets resfile and fills cl from it, and
''' pw_Click then rewrites the whole file.
''' </summary>
Class MainWindow
    Private Sub pw_Click(sender As Object, e As RoutedEventArgs) Handles pw.Click
        Dim sw As IO.StreamWriter
        Try
            ' Removed first so the Add below replaces the password instead of adding a second
            ' entry.
            If cl.ContainsKey("password") Then
                cl.Remove("password")
            End If
            cl.Add("password", txt1.Text)
            ' False overwrites the file, and every entry of cl is written back, not just the
            ' password.
            sw = New IO.StreamWriter(resfile, False)
            Dim line = ""
            For i As Short = 0 To cl.Count - 1
                Dim kvp As KeyValuePair(Of String, String) = cl.ElementAt(i)
                line &= kvp.Key & "=" & kvp.Value & vbCrLf
            Next
            ' The whole key=value text is encrypted in one piece, the form that Loaded decrypts
            ' and splits on CRLF.
            sw.Write(Encrypt(line))
            sw.Close()
            sw = Nothing
            MsgBox("Password was saved", MsgBoxStyle.Information, "Database password")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            sw = Nothing
        End Try
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Dim sr As IO.StreamReader
        Try
            Dim DBpath As String = GetPnWOpt("misc", "database", "")
            ' The file goes in the folder of the database option, so D:\Data\lines.mdb gives
            ' D:\Data\dbpassword.res. With no database set, datapath is used.
            If DBpath <> "" Then DBpath = IO.Path.GetDirectoryName(DBpath)
            If DBpath = "" Then DBpath = datapath
            resfile = DBpath & "\dbpassword.res"
            If IO.File.Exists(resfile) Then
                sr = New IO.StreamReader(resfile)
                Dim pw As String = Decrypt(sr.ReadToEnd)
                sr.Close()
                Dim lines As String() = Split(pw, vbCrLf)
                For Each line As String In lines
                    If line.Length > 0 Then
                        ' A limit of 2 keeps values holding "=" whole, so "password=a=b" gives key
                        ' "password" and value "a=b".
                        Dim pair As String() = line.Split(New Char() {"="c}, 2)
                        cl.Add(pair(0), pair(1))
                    End If
                Next

                ' Only a user who types the stored password sees it in txt1. Any other entry
                ' closes the window.
                Dim s As String = InputBox("Enter current password", "Database password")
                If s = cl("password") Then
                    'no need to check result
                    txt1.Text = cl("password")
                Else
                    MsgBox("Invalid password", MsgBoxStyle.Critical, "Password")
                    Me.Close()
                End If
            Else
                'just store an empty password in the res file
                cl.Add("password", "")
            End If
            sr = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            sr = Nothing
        End Try


    End Sub

End Class
