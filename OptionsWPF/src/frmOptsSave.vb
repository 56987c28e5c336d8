' Saves the current options under a new .ini name, all within the form's Load handler: it copies
' the file at Options("polesnwiresinipath") to the chosen path, then records that file's base name
' and full path under "misc" in the ini at Options("optionsinipath"). The form closes itself on
' every outcome, errors included.
Imports Structures

Public Class frmOptsSave
    Public aFile As String = "" 'this is only set when this form is being called from the wpf options page

    Private Sub frmOptsSave_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim inif As iniReader.Inireader
            Dim res As DialogResult
            Dim newOptionsfile As String
            Dim s_ As String
            inif = New iniReader.Inireader(Options("optionsinipath"))
            ' An empty aFile means the user picks the target, and cancelling closes the form
            ' before anything is copied.
            If aFile.Length = 0 Then
                With SaveFileDialog1
                    .OverwritePrompt = True
                    .Filter = "options file (*.ini)|*.ini"
                    .FileName = ""
                    res = .ShowDialog
                    If res <> DialogResult.OK Then
                        Close()
                        Exit Sub
                    End If
                    newOptionsfile = .FileName
                End With
            Else : newOptionsfile = aFile
            End If

            System.IO.File.Copy(Options("polesnwiresinipath"), newOptionsfile, True)
            ' For example, site.ini is recorded as site.
            s_ = System.IO.Path.GetFileNameWithoutExtension(newOptionsfile)
            inif.Write("misc", "currentoptionsfile", s_)
            inif.Write("misc", "currentoptionsfilepath", newOptionsfile)
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Save options as")
            Me.Close()
        End Try
    End Sub
End Class
