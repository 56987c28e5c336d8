''' <summary>
''' The recent-files list of a WPF window's File menu. Each entry is "name|full path"; the list is kept in
''' the section named after the window in the given ini file (keys 1..n).
''' </summary>
Public Class MRU_WPF
    ''' <summary>Raised when an entry of the list is clicked; ClickedItem holds it.</summary>
    Public Event MenuClicked()

    Private ReadOnly AppName As String
    Private ReadOnly NumFiles As Integer
    Private ReadOnly FileMenu As MenuItem
    Private ReadOnly Entries As New List(Of String)
    Private ReadOnly MenuItems As New List(Of Control)

    Public Property ClickedItem As String

    Public Sub New(ByVal app_name As String, ByVal num_files As Integer, ByVal file_menu As MenuItem)
        AppName = app_name
        NumFiles = num_files
        FileMenu = file_menu
    End Sub

    Public Sub LoadfromSavedList(ByVal IniFile As String)
        Dim ini As New iniReader.Inireader(IniFile)
        Entries.Clear()
        For i As Integer = 1 To NumFiles
            Dim s As String = ini.ReadString(AppName, i.ToString, "")
            If s.Contains("|") Then Entries.Add(s)
        Next
        ShowList()
    End Sub

    Public Sub SaveList(ByVal IniFile As String)
        Dim ini As New iniReader.Inireader(IniFile)
        For i As Integer = 1 To NumFiles
            ini.Write(AppName, i.ToString, If(i <= Entries.Count, Entries(i - 1), ""))
        Next
    End Sub

    ''' <summary>Puts the file at the top, dropping an older entry for the same path and any beyond the length.</summary>
    Public Sub Add(ByVal Name As String, ByVal FullPath As String)
        Entries.RemoveAll(Function(s) String.Equals(s.Substring(s.IndexOf("|") + 1), FullPath, StringComparison.OrdinalIgnoreCase))
        Entries.Insert(0, Name & "|" & FullPath)
        If Entries.Count > NumFiles Then Entries.RemoveRange(NumFiles, Entries.Count - NumFiles)
        ShowList()
    End Sub

    Private Sub ShowList()
        For Each item In MenuItems
            FileMenu.Items.Remove(item)
        Next
        MenuItems.Clear()
        If Entries.Count = 0 Then Exit Sub
        MenuItems.Add(New Separator)
        For i As Integer = 0 To Entries.Count - 1
            Dim item As New MenuItem With {.Header = (i + 1) & " " & Entries(i).Split("|"c)(0), .Tag = Entries(i), .ToolTip = Entries(i).Split("|"c)(1)}
            AddHandler item.Click, AddressOf Item_Click
            MenuItems.Add(item)
        Next
        For Each item In MenuItems
            FileMenu.Items.Add(item)
        Next
    End Sub

    Private Sub Item_Click(sender As Object, e As RoutedEventArgs)
        ClickedItem = CStr(CType(sender, MenuItem).Tag)
        RaiseEvent MenuClicked()
    End Sub
End Class
