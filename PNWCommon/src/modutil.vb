' Gathers shared helpers for a Windows desktop program: option lookups with defaults, INI-style
' accessors that forward to GetPnWOpt/SetPnWOpt, and compass bearings between points given by
' easting and northing, either directly or looked up by id in a DataTable. It also resizes fonts
' recursively on forms, appends lines to a log file, and reloads the span reduction factor on the
' module's model instance apiM. Beside the module, a small Application class exposes assembly
' info, and MySettings hands out one synchronized settings instance.
Imports System.IO
Imports PnWModel.clspnwmodel

Public Module Util

    Public ProfOpen As Boolean
    ''' <summary>
    ''' Dictionary is a reference type, so this field shares the same dictionary object as
    ''' clsGlobalProperties rather than a snapshot of it.
    ''' </summary>
    Public LicenceFileValues As Dictionary(Of String, String) = PnWModel.clsGlobalProperties.LicenceFileValues
    Private apiM As New PnWModel.clspnwmodel

    ''' <summary>
    ''' Returns the option value from a dictionary of options, or a default value in case key is not in the dictionary
    ''' </summary>
    Public Function GetDictOption(ByRef Options As Dictionary(Of String, Object), ByRef key As Object, Optional ByRef DefaultValue As Object = "") As Object
        Try
            ' A missing key makes Item throw KeyNotFoundException, which is turned into
            ' DefaultValue; any other exception propagates to the caller.
            Dim Valor As Object = Options.Item(key)
            Return Valor
        Catch ex As KeyNotFoundException
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Obsolete. Uses modular option value getter
    ''' </summary>
    Public Function GetIniOption(ByRef IniFile As Global.iniReader.Inireader, ByRef section As String, ByRef key As String) As String
        ' The IniFile argument is ignored; the value comes from GetPnWOpt with an empty-string
        ' default.
        Return GetPnWOpt(section, key, "")
    End Function

    Public Sub SetIniOption(ByRef IniFile As Global.iniReader.Inireader, ByRef section As String, ByRef key As String, ByRef Value As String)
        ' IniFile is ignored here too; the write goes through SetPnWOpt.
        SetPnWOpt(section, key, Value)
    End Sub

#Region "GeophraphyandangleComputationFunctions"


    Public Function GetAngleEN(Pole1 As String, Pole2 As String, dt As DataTable) As Single
        Try
            Dim thiseasting As Double
            Dim thisnorthing As Double
            Dim othereasting As Double
            Dim othernorthing As Double

            ' Only the first matching row is used; if no row matches, indexing selRow(0) throws,
            ' and the Catch shows a message box and returns 0.
            Dim selRow As DataRow() = dt.Select("id='" & Pole1 & "'")
            thiseasting = selRow(0).Item("easting")
            thisnorthing = selRow(0).Item("northing")

            selRow = dt.Select("id='" & Pole2 & "'")
            othereasting = selRow(0).Item("easting")
            othernorthing = selRow(0).Item("northing")


            Return GetAngleEN(thiseasting, thisnorthing, othereasting, othernorthing)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the bearing from the first point to the second in degrees, measured clockwise from
    ''' increasing northing. The axis cases avoid dividing by zero, and each quadrant adds its base
    ''' angle. For example, from (0,0) to (1,-1) gives 90+atan(1/1)=135, and to (-1,1) gives
    ''' 270+45=315. Identical points fall into the first branch and give 180.
    ''' </summary>
    Public Function GetAngleEN(thiseasting As Double, thisnorthing As Double, othereasting As Double, othernorthing As Double) As Single

        If thiseasting = othereasting Then
            If othernorthing > thisnorthing Then
                GetAngleEN = 0
            Else
                GetAngleEN = 180
            End If
        ElseIf othernorthing = thisnorthing Then
            If othereasting > thiseasting Then
                GetAngleEN = 90
            Else
                GetAngleEN = 270
            End If
        ElseIf othereasting > thiseasting And othernorthing > thisnorthing Then
            GetAngleEN = Math.Atan((othereasting - thiseasting) / (othernorthing - thisnorthing)) * 180 / Math.PI
        ElseIf othereasting > thiseasting And othernorthing < thisnorthing Then
            GetAngleEN = 90 + (Math.Atan((thisnorthing - othernorthing) / (othereasting - thiseasting)) * 180 / Math.PI)
        ElseIf othereasting < thiseasting And othernorthing < thisnorthing Then
            GetAngleEN = 180 + (Math.Atan((thiseasting - othereasting) / (thisnorthing - othernorthing)) * 180 / Math.PI)
        Else
            GetAngleEN = 270 + (Math.Atan((othernorthing - thisnorthing) / (thiseasting - othereasting)) * 180 / Math.PI)
        End If
        ' GetAngleEN works as the Single return variable here, so the result is rounded to one
        ' decimal place.
        Return Math.Round(GetAngleEN, 1)


    End Function

    Public Function GenerateRandomString(Optional ByVal lenStr As Integer = 20, Optional ByVal upper As Boolean = False) As String
        Dim rand As New Random
        Dim lettersOrNumbers As String = "abcdefghighlmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
        Dim sarray() As Char = lettersOrNumbers.ToCharArray
        Dim res As New System.Text.StringBuilder
        Do
            ' Each character is picked independently and uniformly from the array, and the loop
            ' stops as soon as the length reaches lenStr.
            res.Append(sarray(rand.Next(0, sarray.Length)))
        Loop Until res.Length = lenStr
        Debug.WriteLine(res.Length)
        Return res.ToString

    End Function

#End Region

    ''' <summary>
    ''' Parental is late-bound Object, so members such as Controls and AutoScaleMode are resolved at
    ''' runtime. Fontsz defaults to 0, which keeps each control's own size and only rebuilds its
    ''' font from the family name.
    ''' </summary>
    Public Sub SetFonts(Parental As Object, Optional Fontsz As Single = Nothing)
        Dim Fsize As Single
        For Each ctrl In Parental.Controls
            If TypeOf ctrl Is System.Windows.Forms.GroupBox Or TypeOf ctrl Is System.Windows.Forms.Panel Or TypeOf ctrl Is System.Windows.Forms.TabControl Then
                ' GroupBox, Panel and TabControl are treated as containers, so their children get
                ' fonts while the container's own font is left as it is.
                SetFonts(ctrl, Fontsz)
            Else
                Try
                    If Fontsz > 0 Then
                        Fsize = Fontsz

                    Else
                        Fsize = ctrl.font.size
                    End If
                    ctrl.font = New Drawing.Font(ctrl.font.fontfamily.name.tostring, Fsize)
                Catch ex As Exception
                    MsgBox(ex.Message)

                End Try
            End If
        Next
        Try
            ' Objects without an AutoScaleMode member throw here, and the error is silently
            ' swallowed.
            Parental.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Catch ex As Exception

        End Try

    End Sub
    Public Sub LogIt(aString As String)
        Try        'Log it for good
            ' The log file sits in the same folder as the path stored under polesnwiresinipath,
            ' and each line is text;timestamp;version. Any failure is ignored, so logging never
            ' interrupts the caller.
            Dim strLogFile As String = Path.GetDirectoryName(CStr(CommonInfo("polesnwiresinipath"))) & "\" & "pnw7log.log"
            Dim sw As New StreamWriter(strLogFile, True)
            sw.WriteLine(aString & ";" & Now.ToString & ";" & CommonInfo("version_full"))
            sw.Close()
        Catch ex As Exception
        End Try


    End Sub

    Public Sub ReloadSpanReductionFactor2()
        Try
            If CBool(GetPnWOpt("tiploads", "srf")) Then
                Dim srfs As Array = apiM.GetSRF_list
                ' The srftype option is used as the index into the list that GetSRF_list returns;
                ' an empty SRF string means the factor is disabled.
                apiM.SRF = srfs(GetPnWOpt("tiploads", "srftype"))
            Else
                apiM.SRF = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

End Module

Friend Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            ' Each read builds a new AssemblyInfo for the executing assembly.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly)
        End Get
    End Property

End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.6.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' Synchronized wraps the instance for thread-safe access, and Default always returns this same
    ''' object.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
End Class
