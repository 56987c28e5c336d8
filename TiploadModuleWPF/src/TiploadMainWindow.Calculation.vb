' Runs the tip-load calculation for the pole window and shows its results. It also keeps the
' pole-type and height inputs in step with the model. The calculate menu item commits the tip
' table and has DotheTiploadCalc ask ClsModel for a marked-up text report. DisplayTipResults,
' FormatOverLimit and FormatPassFail turn that report into coloured runs in txtResults.
' DrawResultsPolarDiagram then draws the same results. Choosing a pole type fills the dimension
' fields and shifts attachment heights by the change in pole height, measured from ClsModel.OldHt.
' The focus and mouse-enter handlers record that value before any edit. Option Compare Text makes
' the = and <> string comparisons and Select Case in this file case-insensitive.
Option Compare Text

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports TiploadModel
Imports PnWModel
Imports TipPolarDiagram
Imports System.Math
Imports Structures.modStructures
Imports WPFCustom
Imports ModelForms
Imports System.Windows.Input

Partial Public Class TiploadMainWindow
    Inherits System.Windows.Window

#Region "Properties"
    ''' <summary>
    ''' Assembly version text that GeneratePDF stamps on each PDF report as its Version.
    ''' </summary>
    Private MyBuild As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
    ''' <summary>
    ''' While True, UpdatePoleTypeSelection keeps the length, height, sunk and average-diameter text
    ''' already in the form and skips the attachment-height shift.
    ''' </summary>
    Private LoadingIntoForm As Boolean

#End Region

    ''' <summary>
    ''' Opening a file is refused in trial mode. Any exception raised while opening is shown in a
    ''' message box titled with this method's name and is not passed to the caller.
    ''' </summary>
    Private Sub OpenAFileIfNotTrialmode(ByVal aFile As String, Optional Merge As Boolean = False)
        Try
            If Not GlobalProperties.Trialmode Then

                OpenTiploadFile(aFile, Merge)

            Else
                MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the model inputs from the form, runs the calculation for all cases and returns the
    ''' model's tuple, whose Item1 is the report text. The tuple is a value type, so Return Nothing
    ''' gives a tuple whose Item1 and Item2 are Nothing, not a null reference.
    ''' </summary>
    Public Function DotheTiploadCalc() As (String, Dictionary(Of String, Object))
        Dim FSOK As Boolean
        Dim FS As String = ""
        Dim CalcResults = Nothing
        Try
            notfinished_SaveSelectedLoadsToIni()
            ' Shows the pole-top factor read from the tiploads options, with "1" passed as the
            ' fallback value.
            lblPTAllowance.Content = clspnwmodel.GetPnWOpt("tiploads", "poletopfactor", "1")
            If not_finished_ValidEntries() Then
                PassInfoToModel()
                ForceGridEndEdit(GridCCTs)
                ' Item1 holds the report text. Each circuit heading is wrapped in <B>...</b>,
                ' which DisplayTipResults relies on to pick bold, coloured headings.
                CalcResults = ClsModel.CalcTiploadForAllCases
                If GlobalProperties.Trialmode Then
                    ' In trial mode a one-line notice is placed ahead of the report text, so it
                    ' appears first in the displayed results.
                    CalcResults.item1 = "Trial mode: only " & CShort(2).ToString & " circuits are included in this calculation." & vbCrLf & CalcResults.item1
                    End If

            Else

            End If
            Return CalcResults
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function

    Private Function not_finished_ValidEntries() As Boolean
        Try
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Builds a pole outline for the drawing and hands it to clsTipPolarDiagram with the stay
    ''' settings, the model results, the tip table and both plant objects. Blank is passed through
    ''' unchanged.
    ''' </summary>
    Private Sub DrawResultsPolarDiagram(Optional Blank As Boolean = False)
        Try

            PolarDiag = New clsDrawing(PolarDiagram)

            Dim oPolarDiagram As New clsTipPolarDiagram(PolarDiagram)

            Dim MyPole As New PoleObject

            With MyPole
                ' The array Contains uses default string equality, which Option Compare Text does
                ' not affect, so the text is lower-cased first. For example, "User Defined"
                ' becomes "user defined" and matches. Such poles are drawn round, with their face
                ' taken from the face box.
                If {"", "none", "user defined"}.Contains(cmbPoleType.Text.ToString.ToLower) Then
                    .Round = True
                    .Face = txtFace.ToSingle
                    .Side = 0
                Else
                    ' For catalogue poles, geometry True means round; UpdatePoleTypeSelection uses
                    ' the same convention. Side is set only for non-round poles.
                    Dim getpoleStruct = PnWModel.DataTablesFunctions.GetPoleStructure(cmbPoleType.Text, False)
                    Dim sPoleStructure As StructParameters = getpoleStruct.Item1.Value
                    .Round = sPoleStructure.geometry
                    .Face = sPoleStructure.diamAvLong
                    If Not .Round Then .Side = sPoleStructure.diamAvTrans
                End If
                .Orientation = txtOrientation.ToSingle
            End With

            With oPolarDiagram

                ' CShort rounds to the nearest whole number with ties going to even, so a stay
                ' direction of 44.5 becomes 44 and 45.5 becomes 46.
                .DrawResultsPolarDiagram(chkStay1.IsChecked.Value, chkStay2.IsChecked.Value, PolarDiag, ClsModel.ResultsAll, ClsModel.dt_Tip, MyPole, ClsModel.oPlant1, ClsModel.oPlant2, PolarDiagram, CShort(txtDirStay1.ToSingle), CShort(txtDirStay2.ToSingle), Blank)



            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub notfinished_SaveSelectedLoadsToIni()
        Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: commit tip-table edits, clear the previous output, calculate, keep the
    ''' report in TipResult, render the text, then draw the polar diagram from the same model
    ''' results.
    ''' </summary>
    Private Sub mnuCalc_Click(sender As Object, e As RoutedEventArgs) Handles mnuCalc.Click
        Try
            ' AcceptChanges commits pending row edits in dt_Tip, so every row is in the Unchanged
            ' state before the model reads it.
            ClsModel.dt_Tip.AcceptChanges()
            TipResult = ""
            txtResults.Text = ""

            Dim res As (String, Dictionary(Of String, Object)) = Me.DotheTiploadCalc()

            Dim sResult As String = res.Item1
            TipResult = sResult
            DisplayTipResults(sResult)
            DrawResultsPolarDiagram()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the report on "&lt;B&gt;". A segment containing "&lt;/b&gt;" starts with a circuit
    ''' heading: the heading is drawn bold in the next circuit colour, and its remainder is
    ''' formatted as pass/fail text. For example, "Intro&lt;B&gt;C1&lt;/b&gt;\r\nx PASS" gives
    ''' "Intro" as plain text, then a bold "C1" in colour 0, then a green "x PASS".
    ''' </summary>
    Private Sub DisplayTipResults(ByVal s1 As String)
        Try
            Dim nResult As Int16 = 0
            txtResults.Text = ""
            ' CompareMethod.Text makes the split case-insensitive, so both "<B>" and "<b>"
            ' separate segments.
            Dim vs As String() = Split(s1, "<B>", , CompareMethod.Text)
            txtResults.Inlines.Add("RESULTANT LOADS" & vbCrLf)
            Dim r As System.Windows.Documents.Run = New System.Windows.Documents.Run()
            ' Puts a one-line-per-circuit load summary under the title, ahead of the detailed
            ' sections.
            r.Text = GetSummaryForTop(s1)
            txtResults.Inlines.Add(r)

            For Each sStr As String In vs
                If sStr.Contains("</b>") Then
                    Dim s2 As String() = Split(sStr, "</b>", , CompareMethod.Text)
                    r = New System.Windows.Documents.Run()
                    r.Text = s2(0)
                    r.FontWeight = System.Windows.FontWeights.Bold
                    ' nResult counts headings, so the Nth bold heading gets colour N-1, matching
                    ' the circuit colours used in the polar diagram class.
                    r.Foreground = clsTipPolarDiagram.CircuitColours(nResult)
                    nResult += 1
                    txtResults.Inlines.Add(r)
                    ' String.Contains is ordinal and case-sensitive, so only the exact text "Over
                    ' limit" sends the section to FormatOverLimit.
                    If s2(1).Contains("Over limit") Then
                        FormatOverLimit(s2(1))
                    Else
                        FormatPassFail(s2(1))
                    End If
                Else
                    FormatPassFail(sStr)
                End If
            Next
            lblFoundationStrength.Content = ClsModel.Foundation.Strength
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps only the report lines containing " Load: ", shortens that text to ": " and removes the
    ''' bold markers. For example, "&lt;B&gt;C1&lt;/b&gt; Load: 500 lb" becomes "C1: 500 lb".
    ''' Replace is case-sensitive, so only "&lt;B&gt;" and "&lt;/b&gt;" in exactly that case are
    ''' removed.
    ''' </summary>
    Private Function GetSummaryForTop(s1 As String) As String
        Try
            Dim StrSummary As String = ""
            Dim detailedResults As String() = Split(s1, vbCrLf, , CompareMethod.Text)
            For Each s In detailedResults
                If s.Contains(" Load: ") Then StrSummary &= s.Replace(" Load: ", ": ") & vbCrLf
            Next
            Return StrSummary.Replace("<B>", "").Replace("</b>", "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ": " & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' The text before the first "Over limit: " is formatted normally. Every later part is shown in
    ''' red: its first line is prefixed with "Over limit " and the colon is dropped. For example,
    ''' "a\r\nOver limit: 3 ft\r\nb" gives "a", then a red "Over limit 3 ft", then a red "b".
    ''' </summary>
    Private Sub FormatOverLimit(v As String)
        Try
            Dim NotOverLimit As String() = Split(v, "Over limit: ", , CompareMethod.Text)
            FormatPassFail(NotOverLimit(0))
            For i As Int16 = 1 To NotOverLimit.Length - 1
                Dim vsA As String() = Split(NotOverLimit(i), vbCrLf, , CompareMethod.Text)
                Dim justR As System.Windows.Documents.Run = New System.Windows.Documents.Run()
                justR.Foreground = System.Windows.Media.Brushes.Red
                justR.Text = "Over limit " & vsA(0) & vbCrLf
                txtResults.Inlines.Add(justR)
                For j As Int16 = 1 To vsA.Count - 1
                    justR = New System.Windows.Documents.Run()
                    justR.Foreground = System.Windows.Media.Brushes.Red
                    justR.Text = vsA(j) & vbCrLf
                    txtResults.Inlines.Add(justR)
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the first line as plain text. Each later line becomes its own run: bold green if it
    ''' contains "PASS", otherwise bold red if it contains "FAIL", otherwise black. PASS is checked
    ''' first, so a line holding both words shows green.
    ''' </summary>
    Private Sub FormatPassFail(v As String)
        Try
            Dim FAIL As System.Windows.Media.Brush = System.Windows.Media.Brushes.Red
            Dim PASS As System.Windows.Media.Brush = System.Windows.Media.Brushes.Green
            Dim BLACK As System.Windows.Media.Brush = System.Windows.Media.Brushes.Black
            Dim vs As String() = Split(v, vbCrLf, , CompareMethod.Text)
            ' The first line is usually the rest of a heading line after "</b>", so it is added
            ' with default formatting.
            txtResults.Inlines.Add(vs(0) & vbCrLf)
            Dim justR As System.Windows.Documents.Run
            Dim mystring As String
            For i As Int16 = 1 To vs.Count - 1
                mystring = vs(i)
                justR = New System.Windows.Documents.Run()
                If mystring.Contains("PASS") Then
                    justR.Foreground = PASS
                    justR.FontWeight = System.Windows.FontWeights.Bold
                ElseIf mystring.Contains("FAIL") Then
                    justR.Foreground = FAIL
                    justR.FontWeight = System.Windows.FontWeights.Bold
                Else
                    justR.Foreground = BLACK
                End If
                justR.Text = mystring & vbCrLf
                txtResults.Inlines.Add(justR)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' In full mode, writes the PDF to a path built from the last file name and opens it with the
    ''' shell, unless RunSilent is set.
    ''' </summary>
    Private Sub PrintMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles PrintMenuItem.Click

        If Not GlobalProperties.Trialmode Then
            Dim FilePathToSave As String = PnWModel.PnWCommon2.GetPDFfilename(clsTiploadModel.FileNameLast)
            If Me.GeneratePDF(FilePathToSave) Then
                If Not RunSilent Then Process.Start(FilePathToSave)
            End If
        Else
            MsgBox("That function is not available in Trial mode", MsgBoxStyle.Information, "Print")
        End If
    End Sub

    ''' <summary>
    ''' Without RunSilent, an image of the polar diagram is captured with 0.8 as the capture factor
    ''' and placed in the report. In silent mode no image is set. Returns the report generator's
    ''' success flag.
    ''' </summary>
    Public Function GeneratePDF(FilePathToSave As String) As Boolean
        Dim myPDF As New clsPDFReport(ClsModel, api)
        Dim oWRUtilities As New clsScreenUtilities
        If RunSilent Then
            myPDF.PolarImageFile = Nothing
        Else
            myPDF.PolarImageFile = oWRUtilities.CaptureScreenObject(PolarDiagram, 0.8)

        End If
        myPDF.PDFFilename = FilePathToSave
        myPDF.Version = MyBuild
        Return myPDF.GeneratePDFReport
    End Function
    ''' <summary>
    ''' Handlers_Create and Handlers_Remove must stay paired. Adding a handler that is already
    ''' attached makes it run twice per event.
    ''' </summary>
    Private Sub Handlers_Create()
        AddHandler cmbPoleType.MouseEnter, AddressOf cmbPoleType_MouseEnter
        AddHandler cmbPoleType.SelectionChanged, AddressOf cmbPoleType_SelectionChanged
        AddHandler txtSunk.TextChanged, AddressOf txtSunk_TextChanged
        AddHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
        AddHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
    End Sub

    Private Sub Handlers_Remove()
        RemoveHandler cmbPoleType.MouseEnter, AddressOf cmbPoleType_MouseEnter
        RemoveHandler cmbPoleType.SelectionChanged, AddressOf cmbPoleType_SelectionChanged
        RemoveHandler txtSunk.TextChanged, AddressOf txtSunk_TextChanged
        RemoveHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
        RemoveHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
    End Sub

    ''' <summary>
    ''' Records the current height in metres before a new pole type can be picked, so
    ''' UpdatePoleTypeSelection can measure the height change.
    ''' </summary>
    Private Sub cmbPoleType_MouseEnter(sender As Object, e As MouseEventArgs)
        If txtHt.Text <> "" Then ClsModel.OldHt = api.Convft2m(txtHt.ToSingle)
    End Sub
    Private Sub cmbPoleType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            ' A cleared selection has no added items and is ignored.
            If e.AddedItems.Count > 0 Then
                Dim sPole As String = e.AddedItems(0).ToString
                UpdatePoleTypeSelection(sPole)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' For a catalogue pole type, copies default length, height and sunk depth (metres to feet, one
    ''' decimal) and diameters (millimetres to inches) into the form, then locks those fields. "User
    ''' defined" unlocks them instead. Outside loading, attachment heights move by the new height
    ''' minus OldHt. For example, an OldHt of 10 m and a new height of 12 m gives ChangeHts(2).
    ''' </summary>
    Private Sub UpdatePoleTypeSelection(sPole As String)
        Try
            If sPole <> "" Then
                ClsModel.PoleType = sPole
                ' Under Option Compare Text this check is case-insensitive, so "user defined" is
                ' also treated as user defined.
                If sPole <> "User defined" Then
                    Dim getpoleStruct = PnWModel.DataTablesFunctions.GetPoleStructure(sPole, False)
                    Dim sPoleStructure As StructParameters = getpoleStruct.Item1.Value
                    If Not LoadingIntoForm Then
                        txtLen.Text = api.Convm2ft(sPoleStructure.defLength, 1)
                        If txtHt.Text = "" Then ClsModel.OldHt = sPoleStructure.defHeight 'this ensures that when the pole structure is selected and the height is blank, the change in pole top attachments are computed and added to the ht
                        txtHt.Text = api.Convm2ft(sPoleStructure.defHeight, 1)
                        txtSunk.Text = api.Convm2ft(sPoleStructure.defSunk1, 1)
                    Else
                        ' During loading the form's height is kept, and it becomes the new
                        ' baseline.
                        ClsModel.OldHt = api.Convft2m(txtHt.ToSingle)
                    End If
                    If Not sPoleStructure.geometry Then
                        txtFace.Text = api.Convmm2in(sPoleStructure.diamAvLong, False)
                        txtSide.Text = api.Convmm2in(sPoleStructure.diamAvTrans, False)
                        If txtOrientation.Text.Length = 0 Then txtOrientation.Text = "0"
                        ClsModel.TiploadPoleObject.Round = False
                        txtAveDiam.Clear()
                        If sPoleStructure.diamGLLong > 0 Then
                            'compare the longitudinal and transverse diameters and take the smallest
                            txtPoleDiamGnd1.Text = api.Convmm2in(Math.Min(sPoleStructure.diamGLLong, sPoleStructure.diamGLTrans).ToString, False)
                        Else
                            txtPoleDiamGnd1.Text = ""
                        End If
                    Else
                        ClsModel.TiploadPoleObject.Round = True
                        txtFace.Clear()
                        txtSide.Clear()
                        If Not LoadingIntoForm Then txtAveDiam.Text = api.Convmm2in(sPoleStructure.diamAvLong, False)
                        If sPoleStructure.diamGLLong > 0 Then
                            txtPoleDiamGnd1.Text = api.Convmm2in(sPoleStructure.diamGLLong.ToString, False)
                        Else
                            txtPoleDiamGnd1.Text = ""
                        End If
                    End If
                    If sPoleStructure.diamButtLong > 0 Then
                        ' The footing uses the larger butt diameter, in contrast to the ground
                        ' line, which uses the smaller.
                        txtFooting.Text = api.Convmm2in(Math.Max(sPoleStructure.diamButtLong, sPoleStructure.diamButtTrans).ToString, False)
                    Else
                        ' With no butt diameter, the footing falls back to the average-diameter
                        ' text. For non-round poles that box was cleared above, so the footing
                        ' becomes empty.
                        txtFooting.Text = txtAveDiam.Text
                    End If
                    PoleLengthsLock(False)
                Else
                    PoleLengthsLock(True)
                End If
                If Not LoadingIntoForm Then ChangeHts(api.Convft2m(txtHt.Text) - ClsModel.OldHt)
                PassPoleInfoToModel()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub PoleLengthsLock(TF As Boolean)
        ' True enables the height, length and diameter boxes; False disables them.
        For Each oControl As Control In {txtHt, txtLen, txtAveDiam, txtFace, txtSide}
            oControl.IsEnabled = TF
        Next
    End Sub

    Private Sub txtHt_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtHt.GotFocus
        ' Each of the three focus handlers records the height box, not its own box, as OldHt. The
        ' later height change is measured from that value.
        If ToSingle(txtHt).ValidSingle Then ClsModel.OldHt = api.Convft2m(ToSingle(txtHt).ToSingle)
    End Sub

    Private Sub txtLen_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtLen.GotFocus
        If ToSingle(txtHt).ValidSingle Then ClsModel.OldHt = api.Convft2m(ToSingle(txtHt).ToSingle)
    End Sub

    Private Sub txtSunk_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtSunk.GotFocus
        If ToSingle(txtHt).ValidSingle Then ClsModel.OldHt = api.Convft2m(ToSingle(txtHt).ToSingle)
    End Sub

    ''' <summary>
    ''' Acts only when the height box holds a valid number. It passes the model the difference in
    ''' metres and the current height converted to metres.
    ''' </summary>
    Private Sub ChangeHts(sDiff As Single)
        Try

            Dim sText As TxtBool = ToSingle(txtHt)
            If sText.ValidSingle Then
                ClsModel.ChangeHtsEX(sDiff, api.Convft2m(sText.ToSingle))
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub SaveMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SaveMenuItem.Click
        Try
            SaveProjectFileIfNotTrialmode()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the dialog from the current column's header text, which Select Case compares
    ''' case-insensitively under Option Compare Text. The first three cases end the row edit before
    ''' opening their dialog; the tension column does not.
    ''' </summary>
    Private Sub GridCCTs_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles GridCCTs.MouseDoubleClick
        Try
            If Not IsNothing(GridCCTs.CurrentColumn) Then
                Dim sGridColumn As String = GridCCTs.CurrentColumn.Header
                Select Case sGridColumn
                    Case "Code"
                        e.Source.currentitem.endedit
                        DoubleClickInConductorCode()
                    Case "Attach Ht (ft)"
                        e.Source.currentitem.endedit
                        DoubleClickInAttachHt()
                    Case "Max Load (lb)"
                        e.Source.currentitem.endedit
                        DoubleClickInMES()
                    Case "%NESC Tens."
                        DoubleClickInTensvalue()
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the conductor picker preset to the row's current code. An empty result leaves the cell
    ''' unchanged; any other code is stored in upper case and the current column moves to the
    ''' attach-height column.
    ''' </summary>
    Private Sub DoubleClickInConductorCode()
        Try
            Dim oSelCond As SelectConductor = New SelectConductor(api)
            oSelCond.SelectedConductorCode = GridCCTs.CurrentItem.item("conductor")
            oSelCond.ShowDialog()
            Dim ConductorCode As String = oSelCond.SelectedConductorCode
            If ConductorCode.Length > 0 Then
                GridCCTs.CurrentItem.item("conductor") = ConductorCode.ToUpper
                GridCCTs.CurrentColumn = attht 'set position to Attach Ht column
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub DoubleClickInAttachHt()
        Try
            ' The dialog receives the model's tip table and the pole height.
            Dim aform As DistBelowTip = New DistBelowTip(ClsModel.dt_Tip, ClsModel.TiploadPoleObject.Height)
            aform.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


End Class
