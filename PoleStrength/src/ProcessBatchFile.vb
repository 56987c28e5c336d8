' Runs pole strength calculations for every row of the first sheet of an Excel workbook and merges
' each pole's PDF report into one file, which is then opened. Process passes each row that has a
' first-column value to ProcessARow, which calls DoTheCalcForOneRow. That routine pushes the row
' into the shared clsCalcModel and ParametersObj, runs the ground-line case, and optionally runs
' cases at 1.3 and at a third height. Rows that succeed may be saved to the pole database and are
' printed to a random temp folder, and the keys of failed rows are listed at the end. The current
' row lives in the field dr, and the two batch flags pick which run each
' CalculateOnePoleStrengthCase call performs, so both must be set first.
Imports Structures.modStructures
Imports PnWModel

Class ProcessBatchFile
    ''' <summary>
    ''' Current row; IfN, SendDataToModel, GetLSData and PushAnyValuesToModel all read it, so
    ''' DoTheCalcForOneRow must assign it before any of them run.
    ''' </summary>
    Dim dr As DataRow
    Dim Is2ndCalc_batch As Boolean
    Dim Is3rdCalc_batch As Boolean
    Dim aSp As aSpecies
    ''' <summary>
    ''' Zero-based degradation type; Calckd adds 1 when it passes the type to
    ''' ParametersObj.TypeOfPole.
    ''' </summary>
    Dim PoleDegradationType As Short
    ''' <summary>
    ''' Set by CalculateOnePoleStrengthCase or IfN when they catch an exception, and read once at
    ''' the end of DoTheCalcForOneRow.
    ''' </summary>
    Dim RowCalcFailed As Boolean
    Public Property FileToProcess As String
    Public Property SavePolesToDB As Boolean
    Public Property PermTemp As Boolean
    ''' <summary>
    ''' Rebuilt from scratch by GetPoleDetails before each database save.
    ''' </summary>
    Dim ThePole As New Dictionary(Of String, String)
    ''' <summary>
    ''' Wraps _SetName, which is declared in the Excel region; its value is stored under the
    ''' "setName" key of every saved pole.
    ''' </summary>
    Public Property SetName3 As String
        Get
            Return _SetName
        End Get
        Set(value As String)
            _SetName = value
        End Set
    End Property
    Private tmpDir As String

#Region "Calculations"
    ''' <summary>
    ''' Returns True only if the species exists and no run set RowCalcFailed. Results of earlier
    ''' runs stay in their dictionaries even when a later run fails.
    ''' </summary>
    Private Function DoTheCalcForOneRow(ByVal aDr As DataRow) As Boolean
        Try
            ' Resetting the flags and the model here keeps values from the previous row out of
            ' this row's calculation.
            dr = aDr 'in case calling this routine from a dataRow type iteration
            RowCalcFailed = False
            Is2ndCalc_batch = False
            Is3rdCalc_batch = False
            clsCalcModel.ResetForCalc()
            PushAnyValuesToModel()

            ' Column 4 is the species key; an unknown species shows a message and the row counts
            ' as failed.
            If PnWModelApi.SpeciesDB.Contains(dr(4)) Then
                aSp = PnWModelApi.SpeciesDB.Item(dr(4))

                ' A blank or zero in column 5 picks 1 for softwood species and 2 otherwise; an
                ' entered value such as 3 is used as is, and Calckd then sets TypeOfPole to 4.
                If IfN(5) = 0 Then PoleDegradationType = If(aSp.Softwood, 1, 2) Else PoleDegradationType = dr(5)
                ' Both flags are still False here, so only the ground-line run executes.
                CalculateOnePoleStrengthCase()
                Dim DoA13Calc As Boolean = False
                Dim DoA3rdCalc As Boolean = False
                If IfN(16) > 0 Then DoA13Calc = True 'has a second diameter been input for 1.3m
                If IfN(19) > 0 Then DoA3rdCalc = True 'has a diameter been input for the 3rd height
                'must do the 2nd or 3rd tests AFTER the base test
                If ParametersObj.WP AndAlso DoA13Calc Then
                    ' Setting only Is2ndCalc_batch makes the next CalculateOnePoleStrengthCase
                    ' skip the ground-line and third runs.
                    Add2("calc at 1.3", 0) : Is2ndCalc_batch = True : Is3rdCalc_batch = False
                    CalculateOnePoleStrengthCase()
                End If
                If ParametersObj.WP AndAlso DoA3rdCalc Then
                    ' Is2ndCalc_batch is cleared so this call performs only the third-height run.
                    Add2("calc at 3rd ht", 0) : Is3rdCalc_batch = True : Is2ndCalc_batch = False
                    CalculateOnePoleStrengthCase()
                End If

                ' Built once after every run for the row is done.
                clsCalcModel.GenerateTableFromFactors()
                Return Not RowCalcFailed
            Else
                MsgBox("Species " & dr(4) & " is not in the database", MsgBoxStyle.Information, "Pole import")
                Return False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Column 7 blank with column 8 or 9 filled matches no branch, so GroundSection keeps whatever
    ''' value it already had. Example: columns 7 to 9 all blank gives 1; column 7 set and column 9
    ''' blank gives 2; both set gives 3.
    ''' </summary>
    Private Sub PushAnyValuesToModel()
        Try
            'push section heights
            If IfN(7) = 0 AndAlso IfN(8) = 0 AndAlso IfN(9) = 0 Then
                clsCalcModel.GroundSection = 1
            ElseIf IfN(7) <> 0 AndAlso IfN(9) = 0 Then
                clsCalcModel.GroundSection = 2
            ElseIf IfN(7) <> 0 AndAlso IfN(9) <> 0 Then
                clsCalcModel.GroundSection = 3
            End If

            ' A blank or null column 15 gives False; any other text is passed through as the cell
            ' value.
            ParametersObj.Bolted = IIf(IsDBNull(dr(15)) OrElse Not dr(15).ToString.Trim.Length > 0, False, dr(15))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "PushAnyValuesToModel")
        End Try
    End Sub

    ''' <summary>
    ''' Turns off the 20-year degradation option and takes the degradation factor from ParametersObj
    ''' after setting the one-based pole type.
    ''' </summary>
    Private Sub Calckd(ByVal Idx As Short)
        Try
            ParametersObj.Degradation_20years = False
            ParametersObj.TypeOfPole = Idx + 1
            clsCalcModel.DegradationFactor = ParametersObj.Calculatekd
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each run checks the batch flags itself, so the flag combination set by DoTheCalcForOneRow
    ''' decides which single run does work. The runs have no handlers of their own, so an exception
    ''' from calcLimitState lands here and marks the row as failed.
    ''' </summary>
    Private Sub CalculateOnePoleStrengthCase()
        Try
            DoAGroundLineRun()
            DoASecondRun()
            DoAThirdRun()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RowCalcFailed = True
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same order as the other runs: geometry, then degradation factor, then limit-state
    ''' inputs, then calcLimitState. Results go to dictResultsAt3rdHt.
    ''' </summary>
    Private Sub DoAThirdRun()
        If Is3rdCalc_batch Then
            clsCalcModel.Is2ndCalc = False : clsCalcModel.Is3rdCalc = True
            SendDataToModel(3)
            Calckd(PoleDegradationType)
            GetLSData()
            dictResultsAt3rdHt = clsCalcModel.calcLimitState(False)

        End If
    End Sub
    ''' <summary>
    ''' Results go to dictResultsAt13, which SaveApoleToDB uses when column 22 is 2.
    ''' </summary>
    Private Sub DoASecondRun()
        If Is2ndCalc_batch Then
            clsCalcModel.Is2ndCalc = True : clsCalcModel.Is3rdCalc = False
            SendDataToModel(2)
            Calckd(PoleDegradationType)
            GetLSData()
            dictResultsAt13 = clsCalcModel.calcLimitState(False)

        End If
    End Sub
    ''' <summary>
    ''' Results go to _dictResults, the default set saved when column 22 is null.
    ''' </summary>
    Private Sub DoAGroundLineRun()
        If Not Is2ndCalc_batch AndAlso Not Is3rdCalc_batch Then
            strTempVariables = "" 'to add in any extra variable/values
            clsCalcModel.Is2ndCalc = False : clsCalcModel.Is3rdCalc = False
            SendDataToModel(1)
            Calckd(PoleDegradationType)
            GetLSData()
            _dictResults = clsCalcModel.calcLimitState(False)

        End If
    End Sub
    ''' <summary>
    ''' RunNo 1 is the ground line, 2 is 1.3 above it and 3 is the height in column 18. Fields after
    ''' the Select are the same for every run.
    ''' </summary>
    Private Sub SendDataToModel(ByVal RunNo As Short)
        Try
            With clsCalcModel
                Select Case RunNo
                    Case 1
                        .Height = dr(2)
                        .GroundlineDiameter = dr(6)
                        .FirstSolidSection = IfN(7)
                        If ParametersObj.WP Then .SecondSolidSection = IfN(7) Else .SecondSolidSection = IfN(8) 'If ParametersObj.WP, then don't let bolt hole read from dr(8)
                    Case 2
                        ' A height of 10 in column 2 gives a model height of 8.7; columns 16 and
                        ' 17 supply the diameter and the solid section.
                        .Height = dr(2) - 1.3 : .GroundlineDiameter = dr(16) : .FirstSolidSection = dr(17) : .SecondSolidSection = dr(17)
                    Case 3
                        ' Column 2 of 10 with column 18 of 2.5 gives a height of 7.5; column 18
                        ' also goes to ParametersObj.SectionHt2.
                        .Height = dr(2) - dr(18) : ParametersObj.SectionHt2 = dr(18) : .GroundlineDiameter = dr(19) : .FirstSolidSection = dr(20) : .SecondSolidSection = dr(20)
                End Select
                .Sink = dr(3) : .Len = dr(1) : .PoleHt = dr(2) : .aSpec = aSp
                .TipDiameter = IfN(12)
                .ID = dr(0)
                .FirstDecay = IfN(9) : .SecondDecay = 0

                ' Any non-zero column 14 sets _singleSpanPole to True.
                ._singleSpanPole = Not IfN(14) = 0 'soil move at GL?

            End With
            ParametersObj.PoleAge = IfN(13)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A null cell or blank text gives 0, and anything else is converted to Single. If the
    ''' conversion throws, the row is marked failed and the function returns the default 0.
    ''' </summary>
    Private Function IfN(ByVal idx As Short) As Single
        Try
            Return IIf(IsDBNull(dr(idx)) OrElse dr(idx).ToString.Trim.Length = 0, 0, dr(idx))

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RowCalcFailed = True
        End Try
    End Function
    ''' <summary>
    ''' A blank or null column 21 makes the model use ParametersObj.GetPhi(""); otherwise the
    ''' entered value becomes the resistance factor and UseEnteredPhiValue is True. The other
    ''' factors are fixed constants for every row.
    ''' </summary>
    Private Sub GetLSData()
        Try
            With clsCalcModel

                .UseEnteredPhiValue = IIf(IsDBNull(dr(21)) OrElse Not dr(21).ToString.Trim.Length > 0, False, True)
                .ResistanceFactor = IIf(IsDBNull(dr(21)) OrElse Not dr(21).ToString.Trim.Length > 0, ParametersObj.GetPhi(""), dr(21))
                .midtaper = aSp.midtaper
                .Density = aSp.gammat 'used for dead load calc of pole weight
                .K1LoadCase1 = 1.0#
                .K1LoadCase2 = 0.57
                .Comp = 1.2
                .EffectLenFactor = 1.15#
                .SizeFactor = 1.0#
                .AddLoad = IfN(10)

            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "Save to db"
    ''' <summary>
    ''' An exception here is shown in a message box. The row still gets its PDF and is not listed
    ''' as failed.
    ''' </summary>
    Private Sub SaveApoleToDB(ByVal WhichCheckToSave As Short, ByVal _Remark As Object)
        Try

            Dim dicToSave As New Dictionary(Of String, String)
            ' Any value other than 1, 2 or 3 leaves the dictionary empty, so the key lookups in
            ' GetPoleDetails throw and the message below is shown.
            Select Case WhichCheckToSave
                Case 1
                    dicToSave = _dictResults
                Case 2
                    dicToSave = dictResultsAt13
                Case 3
                    dicToSave = dictResultsAt3rdHt
            End Select
            GetPoleDetails(dicToSave, _Remark)

            ' Sends the filled ThePole with the PermTemp flag and the species strength group.
            _api.AddPole2DB(ThePole, PermTemp, aSp.StrengthGroup)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Length, sink, height, weight and groundline diameter come from clsCalcModel as it stands
    ''' after the row's last run, not necessarily the run whose limits are saved. Diameters are
    ''' multiplied by 1000 before storing.
    ''' </summary>
    Private Sub GetPoleDetails(ByVal dicRes As Dictionary(Of String, String), ByVal _Rem As Object)
        With ThePole
            .Clear()
            .Add("code", ID)
            .Add("description", ID)
            .Add("defLength", clsCalcModel.Len)
            .Add("defSunk1", clsCalcModel.Sink)
            .Add("defHeight", clsCalcModel.PoleHt)
            .Add("material", "Wood")
            .Add("limitnowind", dicRes(loadnames(2)))
            .Add("limitwind1", 0)
            .Add("limitultimate", dicRes(loadnames(1)))
            .Add("limitdownult", dicRes("Vertical strength"))
            .Add("weightTotal", clsCalcModel.TotalWeight)
            .Add("Favourite", False)
            .Add("diamAvLong", ParametersObj.AverageDiameter * 1000)
            .Add("diamGLLong", clsCalcModel.GroundlineDiameter * 1000)
            .Add("geometry", True)
            .Add("setName", SetName3)

            ' A null remark from column 11 is stored as an empty string.
            .Add("remarks", IIf(IsDBNull(_Rem), "", _Rem.ToString))

        End With
    End Sub

#End Region

#Region "load excel file"
    Dim _SetName As String
    ''' <summary>
    ''' Column 22 chooses which result set to save, with 1 when it is null, and column 11 is the
    ''' remark. The PDF is named after ID inside tmpDir, and any exception adds the row to lstFails.
    ''' </summary>
    Private Sub ProcessARow(ByVal dr As DataRow, ByRef acl As Collection, ByVal s1 As String, ByVal lstFails As List(Of String), ByVal tmpDir As String, ByRef pdfcnt As Short)
        Try
            ID = dr(0)
            If DoTheCalcForOneRow(dr) Then
                If SavePolesToDB Then SaveApoleToDB(IIf(IsDBNull(dr(22)), 1, dr(22)), dr(11))
                Printout2(tmpDir & "\" & ID & ".pdf")
            Else
                'create report to show which poles failed
                lstFails.Add(ID)
            End If

        Catch ex As Exception
            lstFails.Add(ID)
        End Try
    End Sub

    Friend Sub Process()
        Dim acl As Collection
        Dim s1 As String

        Try
            Dim exlFile As New ExcelWrapper.ExcelFile(FileToProcess, False)
            Dim dt As New DataTable
            dt = exlFile.GetFirstSheet(Nothing)
            acl = New Collection
            s1 = GetVers()
            Dim lstFails As New List(Of String)
            ' The random folder name means the folder holds only this batch's PDFs, which matters
            ' because CombineThePDFs merges every file in it.
            tmpDir = IO.Path.GetTempPath & IO.Path.GetRandomFileName
            System.IO.Directory.CreateDirectory(tmpDir)
            'create folder with random name in the temp folder
            Dim pdfcnt As Short = 0
            ' Set once before the loop, so every row runs with limit-state calculation on.
            clsCalcModel.LScalc = True
            For idx As Short = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(idx)
                ' Rows with a null first column are skipped and not counted in pdfcnt.
                If Not IsDBNull(dr(0)) Then
                    ProcessARow(dr, acl, s1, lstFails, tmpDir, pdfcnt)
                    pdfcnt += 1 'increment file number for the next stored pdf file name
                End If

            Next
            'combine all the pdfs
            CombineThePDFs(lstFails, tmpDir, pdfcnt)

            If lstFails.Count > 0 Then
                Dim lstfailStr As String = ""
                For Each str As String In lstFails
                    lstfailStr &= str & vbNewLine
                Next
                MsgBox(pdfcnt.ToString & " poles completed." & vbNewLine & "These poles had some error" & vbNewLine & "during processing:" & vbNewLine & lstfailStr, MsgBoxStyle.Information, "Batch")
            Else
                MsgBox(pdfcnt.ToString & " poles completed", MsgBoxStyle.Information, "Batch")

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Merges only when at least one row was processed and the folder has files. Pages are copied
    ''' file by file in the order Directory.GetFiles returns them.
    ''' </summary>
    Private Sub CombineThePDFs(ByVal lstFails As List(Of String), ByVal tmpDir As String, ByVal pdfcnt As Short)
        If pdfcnt > 0 AndAlso IO.Directory.GetFiles(tmpDir).Length > 0 Then 'combine the files
            Dim fileList As String() = IO.Directory.GetFiles(tmpDir)
            'save pdf files to 1 big file 
            'loop thru the files to add their pages 1 by 1
            Dim outputDocument As New PdfSharp.Pdf.PdfDocument
            For Each fileName In fileList
                Dim sourceDoc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(fileName, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                For idx As Short = 0 To sourceDoc.PageCount - 1
                    Dim page As PdfSharp.Pdf.PdfPage = sourceDoc.Pages(idx)
                    outputDocument.AddPage(page)
                Next
            Next
            ' GetTempFileName creates an empty file, and adding ".pdf" gives a separate path that
            ' the merged document is saved to before it opens in the default viewer.
            Dim s2 As String = IO.Path.GetTempFileName & ".pdf"
            outputDocument.Save(s2)
            System.Diagnostics.Process.Start(s2)
        End If
    End Sub
#End Region
End Class
