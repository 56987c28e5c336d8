' Starts the application for a WPF host. It finds the data and user directories, loads options,
' fills the shared CommonInfo dictionary and API settings, then reads and checks the licence file.
' OnStart drives everything in a fixed order: InitialiseCommonVariables, then ValidLicenceFile,
' then RunAfterValidLicenceFile. Each step writes shared state such as DataDirectoryPath,
' userpath, CommonInfo entries and the licence values, and later steps read that state. Most
' helpers catch their own exceptions and show a message box, so a failed step does not stop the
' steps after it. With Option Compare Text, string comparisons written with VB operators and InStr
' ignore case, but String.Contains and IndexOf do not.
Option Compare Text
Imports LicenceTypes.modTypeChecks
Imports System.Reflection
Imports PnWModel
Imports PnWModel.ModCommonAPI_model
Imports APICommon
Imports PnWmodel.clspnwmodel

Public Class Start_WPF
    ''' <summary>
    ''' Set by DataDirectoryLocation. Used as the base for pnw.ini, licence.dat, the default user
    ''' path and a bare database file name.
    ''' </summary>
    Friend DataDirectoryPath As String
    Friend Const ohm As Char = ChrW(937)
    Friend userpath As String
    ''' <summary>
    ''' CR then LF, joined in LoadInfoIntoLicenceFileValues into a single two-character line
    ''' delimiter.
    ''' </summary>
    Friend CR() As Char = {vbCr, vbLf}
    Friend sCompanyName As String
    Friend sSerialNo As String
    Friend Const AppName As String = "Poles 'n' Wires"
    ''' <summary>
    ''' Stays 0 unless the versioned constructor sets it. The licence version check at the end of
    ''' ValidLicenceForThisInstallation compares against it.
    ''' </summary>
    Private Maj As Short = 0
    Private Min As Short
    Private Rev As Integer
    Friend cla As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
    Private _api As PnWModel.clspnwmodel
    Private _Version_to_use As String
    Private _UsedinFormsProject As Boolean

    Public Sub New()
        ' Clears the shared flag now. InitialiseCommonVariables later copies UsedInFormsProject
        ' into it, so a host can set the property after construction and before OnStart.
        Structures.modVariables.UsedInWinformsProject = False
        Me.UsedInFormsProject = False
    End Sub

    Public Sub New(ByVal Vers As String)
        Structures.modVariables.UsedInWinformsProject = False
        Me.UsedInFormsProject = False
        ' Vers must be "major;minor;revision", for example "5;2;17", which gives Maj 5, Min 2 and
        ' Rev 17. Fewer than three parts, or non-numeric parts, throw here.
        Dim c() As String = Vers.Split(";")
        Maj = Convert.ToInt32(c(0))
        Min = Convert.ToInt32(c(1))
        Rev = Convert.ToInt32(c(2))
    End Sub

    Public Property UsedInFormsProject As Boolean
        Get
            Return _UsedinFormsProject
        End Get
        Set(ByVal value As Boolean)
            _UsedinFormsProject = value
        End Set
    End Property

    Public Property Api As Pnwmodel.ClsPnwmodel
        Get
            Return _api
        End Get
        Set(ByVal value As Pnwmodel.ClsPnwmodel)
            _api = value
        End Set
    End Property

    Public Property Version_to_use As String
        Get
            Return _Version_to_use
        End Get
        Set(ByVal value As String)
            _Version_to_use = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when a licence file exists and passes the installation checks. A missing
    ''' licence file switches on trial mode and still returns False.
    ''' </summary>
    Public Function OnStart() As Boolean
        Try
            InitialiseCommonVariables()
            If ValidLicenceFile() Then
                If RunAfterValidLicenceFile() Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Order matters. The data directory must be known before the pnw.ini entry is built. The API
    ''' object must exist before LoadOpts. optionsinipath uses userpath, which CustomiseUserPath
    ''' sets. The version must be read before it goes into CommonInfo, and dbpath must be added
    ''' before InitialiseAPIProperties reads it.
    ''' </summary>
    Private Sub InitialiseCommonVariables()
        Try
            DataDirectoryLocation()
            ' ContainsKey guards keep an entry already present, so running startup again does not
            ' throw on a duplicate key.
            If Not CommonInfo.ContainsKey("polesnwiresinipath") Then CommonInfo.Add("polesnwiresinipath", DataDirectoryPath & "\" & "pnw.ini")
            api = New PnWModel.clspnwmodel("blah")
            Structures.modVariables.UsedInWinformsProject = UsedInFormsProject
            api.LoadOpts()
            CustomiseUserPath()
            If Not CommonInfo.ContainsKey("optionsinipath") Then CommonInfo.Add("optionsinipath", userpath & "\" & "options.ini")
            GetProgramVersion()
            PutInfoIntoOptionsCollection()
            InitialiseAPIProperties()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "WPF:" & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub DataDirectoryLocation()
        Try
            ' The default is the machine-wide CommonApplicationData folder. It can be overridden
            ' by a datadirectory entry in the pnw.ini there, or by a runlocal.txt beside the
            ' executable, which wins last.
            Dim apPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires"
            Dim s As String = ""
            If IO.File.Exists(apPath & "\" & "pnw.ini") Then
                Dim tr As New IO.StreamReader(apPath & "\" & "pnw.ini")
                s = tr.ReadToEnd
                tr.Close()
            End If
            If s.Contains("datadirectory") Then
                ' The text from "datadirectory" onward is split on double quotes, and the third
                ' piece is taken. For datadirectory"="D:\Data" the pieces are datadirectory, =,
                ' D:\Data, so the path is D:\Data.
                Dim ss As String = s.Substring(s.IndexOf("datadirectory"))
                Dim sa() As String = ss.Split(Chr(34))
                Dim sb As String = sa(2)
                DataDirectoryPath = sb
            Else
                DataDirectoryPath = apPath
            End If
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\runlocal.txt") Then DataDirectoryPath = My.Application.Info.DirectoryPath
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "WPF:" & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub CustomiseUserPath()
        Try
            ' Falls back to DataDirectoryPath when the option is absent. A caret stands for a
            ' backslash, so C:^Users^%user%^pnw becomes C:\Users\%user%\pnw, and then %user% is
            ' replaced by the login name.
            userpath = GetPnWOpt("misc", "userpath", DataDirectoryPath)
            userpath = userpath.Replace("^", "\")
            ' This comparison ignores case under Option Compare Text, and it is made before %user%
            ' is substituted. When a separate user path is used, pnw.ini is taken from the user's
            ' own copy.
            If userpath <> DataDirectoryPath Then
                Dim s As String = System.Environment.UserName
                userpath = userpath.Replace("%user%", s)
                CommonInfo.Remove("polesnwiresinipath")
                CommonInfo.Add("polesnwiresinipath", userpath & "\" & "pnw.ini")
                CreateUserDirectoryIfNecessary()
            End If
            ReloadAndResetOptions()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub ReloadAndResetOptions0()
        Try
            With api
                .LoadOpts()
            End With
            ' Reads the same sag-tension and tip-load options that InitialiseAPIProperties reads.
            ' PoleTopFactor and TerrainFactor default to 1.0 when the option is absent.
            ReductionTension = CShort(GetPnWOpt("sagten", "redtens"))
            ReductionSide = CShort(GetPnWOpt("sagten", "redside"))
            iStep = CShort(GetPnWOpt("tiploads", "step"))
            PoleTopFactor = CSng(GetPnWOpt("tiploads", "poletopfactor", 1.0F))
            TerrainFactor = CSng(GetPnWOpt("tiploads", "TerrainFactor", 1.0F))
            StandardTemperature = CSng(GetPnWOpt("sagten", "stdtemp"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub CreateUserDirectoryIfNecessary()
        Try
            ' Files are copied only when missing, so settings already edited in the user directory
            ' are never overwritten.
            If Not IO.Directory.Exists(userpath) Then IO.Directory.CreateDirectory(userpath)
            If Not IO.File.Exists(userpath & "\" & "pnw.ini") Then IO.File.Copy(DataDirectoryPath & "\" & "pnw.ini", userpath & "\" & "pnw.ini")
            If Not IO.File.Exists(userpath & "\" & "options.ini") Then IO.File.Copy(DataDirectoryPath & "\" & "options.ini", userpath & "\" & "options.ini")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Function ValidLicenceFile() As Boolean
        Try
            Dim LicenceFilePath As String = GetLicenceFilePath()
            ' An empty path, which GetLicenceFilePath returns on error, fails without entering
            ' trial mode. A path to a file that does not exist switches on trial mode and loads
            ' the built-in trial values.
            If LicenceFilePath.Length > 0 Then
                If Not IO.File.Exists(LicenceFilePath) Then
                    LoadTrialDefaultsIntoLicenceFileValues()
                    GlobalProperties.Trialmode = True
                    Return False
                Else
                    GlobalProperties.Trialmode = False
                    LoadInfoIntoLicenceFileValues(LicenceFilePath)
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    Private Function GetLicenceFilePath() As String
        Try
            Dim LicenceFilePath As String
            ' A licencetype of 1 asks USBLicence for the path. The value 0, and any other value,
            ' uses licence.dat in the data directory.
            Select Case GetPnWOpt("misc", "licencetype", "0")
                Case 0
                    LicenceFilePath = DataDirectoryPath & "\" & "licence.dat"
                Case 1
                    LicenceFilePath = USBLicence()
                Case Else
                    LicenceFilePath = DataDirectoryPath & "\" & "licence.dat"
            End Select
            Return LicenceFilePath
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function

    Private Sub LoadTrialDefaultsIntoLicenceFileValues()
        Try
            ' Trial values enable every feature key and set major to 100.
            clsGlobalProperties.LicenceFileValues.Add("company", "TRIAL MODE")
            clsGlobalProperties.LicenceFileValues.Add("serial", "TRIAL MODE")
            clsGlobalProperties.LicenceFileValues.Add("major", "100")
            clsGlobalProperties.LicenceFileValues.Add("minor", "0")
            clsGlobalProperties.LicenceFileValues.Add("rev", "0")
            clsGlobalProperties.LicenceFileValues.Add("stay", "yes")
            clsGlobalProperties.LicenceFileValues.Add("stringing", "yes")
            clsGlobalProperties.LicenceFileValues.Add("sag tension", "yes")
            clsGlobalProperties.LicenceFileValues.Add("pole strength", "yes")
            clsGlobalProperties.LicenceFileValues.Add("tipload", "yes")
            clsGlobalProperties.LicenceFileValues.Add("profile", "yes")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub LoadInfoIntoLicenceFileValues(ByVal FilePath As String)
        Try
            Dim berty As String = ReadLicenceFile(FilePath)
            ' The decrypted text is split on CRLF. The first and last pieces are skipped. For
            ' "hdr\r\ncompany=A\r\nserial=B\r\nend", only company=A and serial=B are stored. A
            ' value containing "=" keeps only the text before its second "=".
            Dim be() As String = Split(berty, New String(CR))
            Dim bf() As String
            For j = 1 To be.Length - 2
                If be(j).Length > 0 Then
                    If InStr(be(j), "=") > 0 Then
                        bf = be(j).Split("=")
                        Try
                            clsGlobalProperties.LicenceFileValues.Add(bf(0), bf(1))
                        Catch de As DuplicateNameException
                            ' A repeated key is reported, or stays silent for a network licence,
                            ' and the loop goes on to the next line.
                            If Not apicommon.clsAPICommon.IsAnetworkLicence Then MsgBox(de.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name & ":1")
                        Catch ex As Exception
                            If Not apicommon.clsAPICommon.IsAnetworkLicence Then MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name & ":2")
                        End Try
                    End If
                End If
            Next
            ' company and serial are read after the loop. If either key is missing, the outer
            ' catch reports it with the ":3" suffix.
            sCompanyName = clsGlobalProperties.LicenceFileValues.Item("company")
            sSerialNo = clsGlobalProperties.LicenceFileValues.Item("serial")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name & ":3")
        End Try
    End Sub

    Private Function ReadLicenceFile(ByVal LicenceFilePathA As String) As String
        Try
            Dim tr As New IO.StreamReader(LicenceFilePathA)
            Dim s As String = tr.ReadToEnd
            tr.Close()
            ' The whole file, trimmed, is passed to Decrypt as one string. Any read or decrypt
            ' failure returns an empty string, which leaves no licence lines to load.
            Dim tes As String = Decrypt(s.Trim)
            Return tes
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function

    Private Sub GetProgramVersion()
        If IsNothing(Maj) Then
            Maj = Assembly.GetCallingAssembly.GetName.Version.Major
            Min = Assembly.GetCallingAssembly.GetName.Version.Minor
            Rev = Assembly.GetCallingAssembly.GetName.Version.Revision
        End If
    End Sub

    Private Function RunAfterValidLicenceFile() As Boolean
        Try
            ' The Boolean result depends only on ValidLicenceForThisInstallation.
            If ValidLicenceForThisInstallation() Then
                If incomplete_UpdateNotAvailable() Then

                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    Private Function ValidLicenceForThisInstallation() As Boolean
        Try
            ' A Forms host skips every check below and always passes.
            If Not Structures.modVariables.UsedInWinformsProject Then
                If clsGlobalProperties.LicenceFileValues.Keys.Contains("program") Then
                    ' Under Option Compare Text, "PNW" matches as well as "pnw". An absent program
                    ' key is accepted.
                    If clsGlobalProperties.LicenceFileValues("program") <> "pnw" Then
                        MsgBox("Invalid Licence", MsgBoxStyle.Critical, "Poles 'n' Wires")
                        Return False
                    End If
                End If
                If clsGlobalProperties.LicenceFileValues.Keys.Contains("licenceexpires") Then
                    Dim cul As New System.Globalization.CultureInfo(Globalization.CultureInfo.CurrentCulture.ToString())
                    Dim ci As System.Globalization.CultureInfo = cul
                    ' Sets the thread culture to day-before-month so that CDate reads
                    ' licenceexpires in that order whatever the user's regional settings are.
                    cul.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
                    System.Threading.Thread.CurrentThread.CurrentCulture = cul
                    If Now > CDate(clsGlobalProperties.LicenceFileValues("licenceexpires")) Then
                        MsgBox("Your licence has expired.", MsgBoxStyle.Critical, "Poles 'n' Wires")
                        Return False
                    End If
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci
                End If
                ' Runs the helper executable and reads all of its standard output before
                ' WaitForExit, so a full output pipe cannot block the child process.
                Dim pp As New Process
                pp.StartInfo.FileName = "sessionprotocolinfo.exe"
                pp.StartInfo.Arguments = ""
                pp.StartInfo.UseShellExecute = False
                pp.StartInfo.RedirectStandardOutput = True
                pp.Start()
                Dim stdinfo As String = pp.StandardOutput.ReadToEnd
                pp.WaitForExit()
                Dim remotedesktop As Boolean
                If clsGlobalProperties.LicenceFileValues.Keys.Contains("TS") Then
                    remotedesktop = (clsGlobalProperties.LicenceFileValues("TS") = "yes")
                Else
                    remotedesktop = False
                End If
                ' Unless the licence has TS=yes, the helper's output must contain "Console"
                ' (case-sensitive), or startup is refused.
                If Not remotedesktop Then
                    If stdinfo.Contains("Console") Then
                    Else
                        MsgBox("This program cannot run in this environment", MsgBoxStyle.Information, AppName)
                        Return False
                    End If
                End If
                ' LicenceTypeValue comes from the same licencetype option that chose the licence
                ' file path. The licence's hd value is then checked with CheckLicenceByType.
                LicenceTypeValue = CShort(GetPnWOpt("misc", "licencetype", 0))
                If Not CheckLicenceByType(clsGlobalProperties.LicenceFileValues("hd")) Then
                    MsgBox("Invalid activation code", MsgBoxStyle.Information, "Poles 'n' Wires:2")
                    Return False
                End If
                ' Passes when the program's major version is below the licence's major, or equal
                ' to it with a minor version no higher. For example, program 5.2 passes with a 5.3
                ' licence, but 6.0 fails with a 5.9 licence.
                If Maj < CInt(clsGlobalProperties.LicenceFileValues("major")) Or (Maj = CInt(clsGlobalProperties.LicenceFileValues("major")) And Min <= CInt(clsGlobalProperties.LicenceFileValues("minor"))) Then

                Else
                    MsgBox("Your licence is not valid for this version of the program", MsgBoxStyle.Critical, AppName)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Puts the information into the common global options collection.
    ''' We do this here, so that the API doesn't try to obtain information
    ''' from the DB that doesn't exist in the Forms version - thanks to
    ''' old-style data coming out of the db, we dont want use of the db out of here.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PutInfoIntoOptionsCollection()
        Try
            Dim cicp As Generic.Dictionary(Of String, Object) = CommonInfo
            ' StressStrain is always the opposite of Metric.
            If CBool(GetPnWOpt("misc", "metric")) Then
                Metric = True
            Else
                Metric = False
            End If
            If Not Metric Then
                StressStrain = True
            Else
                StressStrain = False
            End If
            Dim ss As String = CStr(GetPnWOpt("misc", "database"))
            ' A value that is only a file name, such as pnw.mdb, is placed in the data directory.
            ' A value with a folder part is used as given.
            If IO.Path.GetFileName(ss).Trim = ss.Trim Then
                If Not cicp.ContainsKey("dbpath") Then cicp.Add("dbpath", DataDirectoryPath & "\" & ss)
            Else
                If Not cicp.ContainsKey("dbpath") Then cicp.Add("dbpath", ss)
            End If
            ' version holds major.minor, such as "5.2". version_full adds the revision, giving
            ' "5.2.17".
            If Not cicp.ContainsKey("version") Then cicp.Add("version", Strings.Join(New String() {Maj.ToString, Min.ToString}, "."))
            If Not cicp.ContainsKey("version_full") Then cicp.Add("version_full", Strings.Join(New String() {Maj.ToString, Min.ToString, Rev.ToString}, "."))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub InitialiseAPIProperties()
        Try
            ' If PutInfoIntoOptionsCollection failed before adding dbpath, this lookup throws, and
            ' the catch below stops the tension table from loading.
            PnWDB = CommonInfo("dbpath")
            ReductionTension = CShort(GetPnWOpt("sagten", "redtens"))
            ReductionSide = CShort(GetPnWOpt("sagten", "redside"))
            iStep = CShort(GetPnWOpt("tiploads", "step"))
            Api.LoadTensionTableAtStart("")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Function incomplete_UpdateNotAvailable() As Boolean
        Return True
    End Function

End Class
