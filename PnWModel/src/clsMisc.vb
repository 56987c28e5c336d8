Option Compare Text
Imports MigraDoc.DocumentObjectModel
Imports Structures
Imports System.Reflection
Imports System.Text
Public Class clsMisc
    Public collSECV As New Collection

    ''' <summary>Licence types kept in the option misc/licencetype (6 is the SQL one).</summary>
    Public Enum eLicencetype
        ShowDiagram = 4
    End Enum

    ''' <summary>
    ''' Styles must be added after their base style exists. An exception shows a message and leaves
    ''' every later style in this list undefined.
    ''' </summary>
    Public Sub DefineStyles(ByVal adocument As MigraDoc.DocumentObjectModel.Document)
        Dim style As Style
        PNWReports.Fonts.SetFontResolver()

        Try
            ' Get the predefined style Normal.
            style = adocument.Styles("Normal")
            ' Because all styles are derived from Normal, the next line 
            ' changes the font of the whole document
            ' Could be overwritten in a derived style
            ' or by setting the Font property of a Section, Column, Row or Cell.
            style.Font.Name = "Times New Roman"
            style.Font.Size = 12

            ' Heading1 font new/modified
            style = adocument.Styles("Heading1")
            style.Font.Name = "Tahoma"
            style.Font.Size = 14
            style.Font.Bold = True
            style.Font.Color = MigraDoc.DocumentObjectModel.Colors.DarkBlue
            ' Now a Style can identify how the paragraphs are laid out.
            ' In this case it starts on a new page. 
            style.ParagraphFormat.PageBreakBefore = True
            style.ParagraphFormat.SpaceAfter = 6

            ' new/modified, based on Heading1-formatting
            style = adocument.Styles.AddStyle("Heading1-R", "Heading1")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Right

            ' new/modified, based on Heading1-R-formatting
            style = adocument.Styles.AddStyle("Heading1-Rl", "Heading1-R")
            style.Font.Size = 18

            ' Modify the predefined style Heading2.
            style = adocument.Styles("Heading2")
            style.Font.Size = 12
            style.Font.Bold = True
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.SpaceBefore = 6
            style.ParagraphFormat.SpaceAfter = 6

            ' Modify the predefined style Heading3.
            style = adocument.Styles("Heading3")
            style.Font.Size = 10
            style.Font.Bold = True
            style.Font.Italic = True
            style.ParagraphFormat.SpaceBefore = 6
            style.ParagraphFormat.SpaceAfter = 3

            ' Modify the predefined style Header.
            style = adocument.Styles("Header")
            ' The right tab at 16cm lets header text be pushed to the right margin.
            style.ParagraphFormat.AddTabStop("16cm", TabAlignment.Right)

            ' Modify the predefined style Footer.
            style = adocument.Styles("Footer")
            ' The lines of the footer are centered on the two tabs.
            ' AddTabStop has two parameters, the position and the alignment.
            ' The position can be expressed as a number(the centimeter unit 
            ' is assumed then) or as a string that is parsed as a unit 
            ' including unit. Leading spaces are always ignored. Although 
            ' this looks like text, it is something different.
            style.ParagraphFormat.AddTabStop("8cm", TabAlignment.Center)
            style.ParagraphFormat.AddTabStop("16.5cm", TabAlignment.Right)
            ' Set the font size a bit smaller
            style.Font.Size = 8

            ' Create a new style called TextBox based on the normal style.
            style = adocument.Styles.AddStyle("TextBox", "Normal")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Justify
            style.ParagraphFormat.Borders.Width = 2.5
            ' The spaces to the border should be 3pt
            style.ParagraphFormat.Borders.Distance = "3pt"
            style.ParagraphFormat.Shading.Color = MigraDoc.DocumentObjectModel.Colors.SkyBlue

            style = adocument.Styles.AddStyle("Title", "Normal")
            style.ParagraphFormat.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            style.ParagraphFormat.Alignment = ParagraphAlignment.Center
            style.ParagraphFormat.SpaceAfter = "1cm"
            style.Font.Size = 16

            ' Create a new paragraph style based on "Normal", set Font to Bold
            style = adocument.Styles.AddStyle("Norm-bold", "Normal")
            style.Font.Bold = True
            ' Create a new paragraph style based on "Normal", set Font to Italic
            style = adocument.Styles.AddStyle("Norm-italic", "Normal")
            style.Font.Italic = True

            ' Create a new paragraph style based on "Normal", set Font orientation to centre
            style = adocument.Styles.AddStyle("Norm-c", "Normal")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Center

            ' Create a new paragraph style based on "Normal", set Font orientation to right
            style = adocument.Styles.AddStyle("Norm-R", "Normal")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Right

            ' Create a new paragraph style based on "Normal", set Font orientation to centre, font 8
            style = adocument.Styles.AddStyle("Norm-c-sml", "Normal")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Center
            style.Font.Size = 8
            style = adocument.Styles.AddStyle("Norm-sml", "Normal")
            style.Font.Size = 10
            style = adocument.Styles.AddStyle("Norm-large", "Normal")
            style.Font.Size = 18
            ' Norm-large must exist before this line.
            style = adocument.Styles.AddStyle("Norm-large-R", "Norm-large")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Right
            ' Norm-sml must exist before this line.
            style = adocument.Styles.AddStyle("Norm-sml-italic", "Norm-sml")
            style.Font.Italic = True
            style = adocument.Styles.AddStyle("Norm-vsml", "Normal")
            style.Font.Size = 8

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; styles")
        End Try

    End Sub
    ''' <summary>
    ''' True only when the difference is strictly below 0.005; 1.0 and 1.01 give False, and NaN
    ''' always gives False.
    ''' </summary>
    Public Function SN(Val1 As Double, val2 As Double) As Boolean
        Try
            If Math.Abs(Val1 - val2) < 0.005 Then
                SN = True
            Else
                SN = False
            End If
        Catch
            Return False
        End Try
    End Function

    Public Structure XMLfilecontents
        Public ID As String
        Public filecontents As String
        Public aDict As Dictionary(Of String, Object)
        Public ResultsString As String
    End Structure

    Public Function GetENfromDistBearing(Dist As Single, Dirc As Single) As (E As Double, N As Double)
        Try

            ' Dirc is in degrees clockwise from north, so 10 at 90 gives a local E of 10 and a
            ' local N of about 0.
            Dim N As Double = Dist * Math.Cos(Dirc * Math.PI / 180)
            Dim E As Double = Dist * Math.Sin(Dirc * Math.PI / 180)

            Return (E, N)

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns a whole-degree angle from the signs of X and Y: (1,1) gives 45, (-1,1) gives 135,
    ''' (-1,-1) gives 225, (1,-1) gives 315 and (0,0) gives 0.
    ''' </summary>
    Public Function ReturnResultAngleEX(ByVal forceInX As Single, ByVal forceInY As Single) As Single
        '9th August 2008 a compass as for Return Result Angle.
        'calc resultant angle of f2
        'conventional angles, clockwise rotation
        'forceInX and Y are the difference in coordinate values
        Dim Grds As Single = 0
        If forceInX = 0 Then
            If forceInY < 0 Then
                Grds = 270
            Else
                If forceInY = 0 Then Grds = 0 Else Grds = 90
            End If
        Else
            ' The absolute arctangent gives the 0–90 reference angle; the sign tests below place
            ' it in its quadrant.
            Grds = Math.Abs(Math.Atan(forceInY / forceInX)) * 180 / Math.PI
            Dim tmp As Single = Grds

            If forceInX < 0 Then
                If forceInY < 0 Then Grds += 180 Else Grds = 180 - Grds
            Else
                If forceInY < 0 Then Grds = 360 - Grds
            End If
        End If
        While Grds >= 360
            Grds -= 360
        End While
        Return Math.Round(Grds, 0)

    End Function
    ''' <summary>
    ''' Controls are handled late-bound, and a control without a Font is skipped by the empty Catch.
    ''' </summary>
    Public Sub SetFonts(Parental As Object, Optional Fontsz As Single = 0)
        'PURPOSE:   Set the standard Drawing Font Style of the Screen, irrespective of resolution
        '           used to set font sizes of Control Objects.
        Dim ctrlfnt As Single

        For Each F As Object In Parental.Controls
            If TypeOf F Is GroupBox Or TypeOf F Is Panel Or TypeOf F Is TabControl Then
                ' Containers are recursed with the same Fontsz, so their children get the same
                ' size as the form's other controls.
                SetFonts(F, Fontsz)
            Else
                Try
                    If Fontsz > 0 Then
                        ctrlfnt = Fontsz
                    Else
                        ctrlfnt = F.font.size
                    End If
                    F.font = New System.Drawing.Font(F.font.fontfamily.name.ToString, ctrlfnt)
                Catch ex As Exception
                End Try
            End If
        Next

        Try
            ' Only objects exposing AutoScaleMode accept this; others throw and are ignored.
            Parental.AutoScaleMode = AutoScaleMode.Dpi
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each call seeds a new Random from the clock, so calls in quick succession can return the
    ''' same string.
    ''' </summary>
    Public Function GenerateRandomString(Optional lenStr As Integer = 20, Optional upper As Boolean = False) As String
        ' Create a new Random instance
        Dim random As New Random()
        ' Define the characters allowed in the random string
        Dim allowedChars As Char() = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789".ToCharArray()
        ' Create a StringBuilder to concatenate the random characters
        Dim sb As New StringBuilder()

        ' Loop until the desired length is reached
        Do
            ' Append a random character from the allowedChars array
            sb.Append(allowedChars(random.Next(0, allowedChars.Length)))
        Loop While sb.Length <> lenStr

        ' Debug print the length of the generated string
        Debug.WriteLine(sb.Length)

        ' Return the generated random string
        Return sb.ToString()
    End Function


    Public Function GetVolNumber(sDir As String) As String
        Try
            Dim fileSystemObject, driveSet, drive As Object

            ' "C:\Data" gives "C:"; a path shorter than two characters throws, which shows a
            ' message and returns Nothing.
            Dim driveLetter As String = sDir.Substring(0, 2) ' Specify the drive letter (e.g., "C:")
            Dim queryText As String = "Select * from Win32_LogicalDisk Where Name = '" + driveLetter + "'"
            Dim targetComputer As String = "." ' Specify the target computer name, or "." for the local machine

            fileSystemObject = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" + targetComputer + "\root\cimv2")
            driveSet = fileSystemObject.ExecQuery(queryText)

            ' Returns the first matching disk; no match returns Nothing.
            For Each drive In driveSet
                Return drive.VolumeSerialNumber
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Matching is case-insensitive under Option Compare Text. Only sections loading1 to loading7
    ''' are searched; an unmatched name returns False.
    ''' </summary>
    Public Shared Function NotaWindLoad(ldname As String) As Boolean
        'Returns True if not a wind loaded load
        Try

            If ldname = "" Then Return False

            For I As Int16 = 1 To 7
                If clspnwmodel.GetPnWOpt("loading" & I.ToString, "name") = ldname Then
                    ' A missing windcond defaults to "0" and counts as no wind; a non-numeric
                    ' value throws and returns False.
                    If Convert.ToSingle(clspnwmodel.GetPnWOpt("loading" & I.ToString, "windcond", "0")) <= 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the chosen path, or Nothing when the dialog is cancelled or saving fails.
    ''' </summary>
    Public Shared Function SaveDTtoExcel(DT As DataTable, Optional FileName As String = "", Optional SheetName As String = "") As String
        Dim sFile As String
        Try
            Dim sfd As New SaveFileDialog
            sfd.Filter = "*.xlsx|*.xlsx"
            sfd.FileName = FileName
            sfd.OverwritePrompt = True
            Dim result As DialogResult = sfd.ShowDialog
            If result = DialogResult.OK Then
                sFile = sfd.FileName
                Dim F = New ExcelWrapper.ExcelFile(sFile, True)
                ' An empty SheetName falls back to the file name without its extension.
                Dim Sheet = New ExcelWrapper.WBSheet(If(SheetName = "", System.IO.Path.GetFileNameWithoutExtension(sFile), SheetName))
                F.AddSheet(Sheet)
                Sheet.AddDataTable(DT)
                Sheet.HeaderBackColour = System.Drawing.Color.LawnGreen
                F.Save()
            End If

            Return sFile
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function
End Class
