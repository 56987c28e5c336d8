Module modEmail
    ''' <summary>
    ''' Opens a new message in the user's mail program. A mail link carries no attachment, so the
    ''' body names the file, which the caller puts on the clipboard. Where no mail program is set up
    ''' nothing opens.
    ''' </summary>
    Friend Sub SendEmail(ToAddress As String, Subject As String, Body As String, Attachment As String)
        Try
            Process.Start("mailto:" & ToAddress & "?subject=" & Uri.EscapeDataString(Subject) & "&body=" & Uri.EscapeDataString(Body & vbCrLf & Attachment))
        Catch ex As Exception
        End Try
    End Sub
End Module
