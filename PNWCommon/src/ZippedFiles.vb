' Collects support files into a fresh temporary folder and zips them. The constructor creates the
' folder; CreateZipfile copies in the ini file, licence.dat when present, the database and a text
' file of version and system details, then zips the folder and stores the archive path in
' ZippedFile. CopyToClipboard then offers that path as a file drop, so it must follow
' CreateZipfile. Unzip extracts into the same folder. Errors are shown in a message box naming the
' assembly and method, and are not rethrown.
Imports System.IO
Imports System.IO.Compression
Imports FormsClipboard = System.Windows.Forms.Clipboard
Public Class ZippedFiles

    Public DirectoryToUse As String
    Public ZippedFile As String

    Public Sub New()
        Try
            ' A GUID-named folder keeps separate instances from sharing files.
            DirectoryToUse = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
            Directory.CreateDirectory(DirectoryToUse)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName().Name + ":" + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    Public Sub CreateZipfile()
        ' i counts completed steps so the error message shows how far the method got: a failed
        ' database copy reports "Step 5".
        Dim i As Int16 = 0
        Try
            Dim zip As String = Guid.NewGuid().ToString + ".zip"
            ' The zip is created directly in the temp folder, outside DirectoryToUse, so the
            ' archive never tries to include itself.
            zip = Path.GetTempPath + zip

            i += 1
            Dim f As String = PnWModel.clspnwmodel.CommonInfo("polesnwiresinipath")
            i += 1
            File.Copy(f, DirectoryToUse & "\" & Path.GetFileName(f))
            i += 1
            f = Path.GetDirectoryName(f) & "\licence.dat"
            i += 1
            If File.Exists(f) Then File.Copy(f, DirectoryToUse & "\" & Path.GetFileName(f))
            i += 1
            f = PnWModel.clspnwmodel.CommonInfo("dbpath")
            File.Copy(f, DirectoryToUse & "\" & Path.GetFileName(f))
            i += 1
            Dim definfo As String = Path.GetTempFileName + ".txt"
            i += 1
            Using writer As New StreamWriter(definfo)
            i += 1
            writer.WriteLine(FileVerInfo())
            writer.WriteLine("")
            writer.WriteLine("OS version:" + System.Environment.OSVersion.ToString())
            writer.WriteLine("64 bit " + System.Environment.Is64BitOperatingSystem.ToString())
            writer.WriteLine("program directory:" + Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location))
            writer.WriteLine("serial " & PnWModel.clsGlobalProperties.LicenceFileValues("serial"))
            ' The expiry line is written only when that key exists, while "serial" is read without
            ' a check.
            If PnWModel.clsGlobalProperties.LicenceFileValues.ContainsKey("asdate") Then writer.WriteLine("AS expiry date " & PnWModel.clsGlobalProperties.LicenceFileValues("asdate"))
            i += 1
            writer.Close()
            End Using
            i += 1
            ' Copying into the folder is what puts the info file into the archive.
            File.Copy(definfo, DirectoryToUse & "\" & Path.GetFileName(definfo))
            i += 1
            ' CreateFromDirectory throws if the target file exists, so any earlier file is deleted
            ' first.
            If File.Exists(zip) Then File.Delete(zip)
            i += 1
            ZipFile.CreateFromDirectory(DirectoryToUse, zip)
            i += 1
            ZippedFile = zip
        Catch ex As Exception
            MsgBox("Step " & i.ToString + vbNewLine + ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName().Name + ":" + System.Reflection.MethodInfo.GetCurrentMethod().Name)
            ' An empty ZippedFile tells callers that no archive was made.
            ZippedFile = ""
        End Try
    End Sub

    ''' <summary>
    ''' Lists each file in the application base directory with its file version, one per line. A
    ''' file whose version can't be read gets an error line instead of stopping the listing.
    ''' </summary>
    Private Function FileVerInfo() As String
        Try
            Dim result As String = ""
            Dim di As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Dim aryFi As IO.FileInfo() = di.GetFiles("*")

            Dim fi As IO.FileInfo
            Dim fvi As FileVersionInfo
            Dim build As String = ""
            For Each fi In aryFi
                Try
                    fvi = FileVersionInfo.GetVersionInfo(fi.FullName)
                    build &= vbNewLine + fi.Name + "; " + fvi.FileVersion
                Catch ex As Exception
                    build &= vbNewLine + fi.Name + ";error retrieving information;" + ex.Message
                End Try
            Next
            result = build
            Return result
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName().Name + ":" + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function

    Public Sub CopyToClipboard()

        Try
            Dim strary(0) As String
            strary(0) = ZippedFile
            Dim data As New DataObject
            ' FileDrop takes an array of paths; here it has one element, the zip.
            data.SetData(DataFormats.FileDrop, True, strary)

            FormsClipboard.Clear()
            ' Passing True keeps the data on the clipboard after the application exits.
            FormsClipboard.SetDataObject(data, True)

            MsgBox("Zip file copied to Clipboard", MsgBoxStyle.Information, "Share Profile")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName().Name + ":" + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False after showing the message if extraction fails, for example when an extracted
    ''' file already exists in the folder.
    ''' </summary>
    Public Function Unzip(ByVal aFile As String) As Boolean
        Try
            ZipFile.ExtractToDirectory(aFile, DirectoryToUse)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName().Name + ":" + System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

End Class
