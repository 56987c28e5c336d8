''' <summary>
''' The most recently used files, listed at the end of a File menu under a separator. Picking
''' one raises OpenFile. The list is kept between runs in a text file, one path a line, named
''' after the application, beside options.ini (or in the user's application data folder).
''' </summary>
Public Class MruList

    Public Event OpenFile(ByVal file_name As String)

    Private ReadOnly FileMenu As ToolStripMenuItem
    Private ReadOnly NumFiles As Integer
    Private ReadOnly ListFile As String
    Private ReadOnly FileNames As New List(Of String)
    Private ReadOnly MenuItems As New List(Of ToolStripItem)

    Public Sub New(ByVal app_name As String, ByVal file_menu As ToolStripMenuItem, ByVal num_files As Integer)
        FileMenu = file_menu
        NumFiles = num_files
        Dim ini As Object = Nothing
        If PnWModel.clspnwmodel.CommonInfo.TryGetValue("optionsinipath", ini) AndAlso CStr(ini) <> "" Then
            ListFile = Path.Combine(Path.GetDirectoryName(CStr(ini)), app_name & " recent files.txt")
        Else
            ListFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), app_name & " recent files.txt")
        End If
        Try
            If File.Exists(ListFile) Then FileNames.AddRange(File.ReadAllLines(ListFile).Where(Function(f) f <> "").Take(NumFiles))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        ShowList()
    End Sub

    ''' <summary>
    ''' Puts the file at the top of the list, dropping an older entry for it and any beyond the
    ''' list length, and saves the list.
    ''' </summary>
    Public Sub Add(ByVal file_name As String)
        If String.IsNullOrEmpty(file_name) Then Exit Sub
        FileNames.RemoveAll(Function(f) String.Equals(f, file_name, StringComparison.OrdinalIgnoreCase))
        FileNames.Insert(0, file_name)
        If FileNames.Count > NumFiles Then FileNames.RemoveRange(NumFiles, FileNames.Count - NumFiles)
        Try
            File.WriteAllLines(ListFile, FileNames)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        ShowList()
    End Sub

    Private Sub ShowList()
        For Each item In MenuItems
            FileMenu.DropDownItems.Remove(item)
        Next
        MenuItems.Clear()
        If FileNames.Count = 0 Then Exit Sub
        MenuItems.Add(New ToolStripSeparator)
        For i As Integer = 0 To FileNames.Count - 1
            ' Shows "&1 name.ext"; the full path is in the tooltip and the Tag.
            Dim item As New ToolStripMenuItem("&" & (i + 1) & " " & Path.GetFileName(FileNames(i))) With {.Tag = FileNames(i), .ToolTipText = FileNames(i)}
            AddHandler item.Click, AddressOf MruItem_Click
            MenuItems.Add(item)
        Next
        FileMenu.DropDownItems.AddRange(MenuItems.ToArray)
    End Sub

    Private Sub MruItem_Click(sender As Object, e As EventArgs)
        RaiseEvent OpenFile(CStr(DirectCast(sender, ToolStripMenuItem).Tag))
    End Sub

End Class
