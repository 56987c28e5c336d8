' Computes an allowable conductor sag and the matching spacing from the public Single fields of
' Calculate, picking the formula by the standard held in PnWModel, and prints the inputs and sag
' result as an A4 PDF. Within one standard, CalcXarm inverts the sag formula used by calcSag.
' Printout builds a MigraDoc document, fills it through AddContent (which calls calcSag), renders
' it to a temp file, then passes the path through AddOptions, which may append an options report,
' before opening it. None of the methods take parameters, so the fields must be set before calling
' them.
Option Explicit On
Imports System.Reflection
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.Rendering
Module modCondSpacing
    Friend api As PnWModel.clspnwmodel
    ''' <summary>
    ''' One shared Calculate instance, reachable across the assembly, so its fields and methods are
    ''' used through a single object.
    ''' </summary>
    Friend clsCalc As New Calculate
    Friend ProjName As String
End Module
''' <summary>
''' Computations...
''' </summary>
Friend Class Calculate
    ''' <summary>
    ''' Inputs read by calcSag, CalcXarm and the report; nothing here validates them, and both
    ''' calculations read StandardToUse at call time rather than storing it.
    ''' </summary>
    Public k, U, X, X1, Y, Y1, SagVertical, SeparationVert, LengthInsulator As Single
    ''' <summary>
    ''' On any exception it shows a message box and returns 0. The NESC2023 case has no statements,
    ''' so Sag keeps its default of 0 and that standard also yields 0.
    ''' </summary>
    Public Function calcSag() As Single
        Try
            Dim Sag, Length As Single
            Select Case PnWModel.clspnwmodel.StandardToUse
                Case PnWModel.Standards.AS7101_2021
                    Length = CSng((X ^ 2 + Y ^ 2) ^ 0.5)
                    ' Example: X=3, Y=4 gives Length=5; U=22 gives 484/20000=0.0242;
                    ' (5−0.0242)/0.75≈6.6344, squared ≈44.015, rounded to 44.02.
                    Sag = CSng(((Length - U ^ 2 / 20000.0) / 0.75) ^ 2)
                Case PnWModel.Standards.NESC2023
                Case Else
                    ' Outside AS7101 the vertical separation is weighted by 1.2 before the
                    ' diagonal length is taken.
                    Length = CSng((X ^ 2 + (1.2 * Y) ^ 2) ^ 0.5)
                    ' Example: X=1, Y=0, U=33, k=0.4, LengthInsulator=0.5 gives
                    ' ((1−0.22)/0.4)^2−0.5 = 3.8025−0.5 ≈ 3.30.
                    Sag = CSng(((Length - U / 150) / k) ^ 2 - LengthInsulator)
            End Select
            calcSag = CSng(Math.Round(Sag, 2))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, [Assembly].GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            calcSag = 0
        End Try
    End Function

    ''' <summary>
    ''' Solves the calcSag formula for the separation length given SagVertical; like calcSag, it
    ''' returns 0 on error or for NESC2023.
    ''' </summary>
    Public Function CalcXarm() As Single
        Dim Length, Xarm As Single
        Length = 0
        Try
            Select Case PnWModel.clspnwmodel.StandardToUse
                Case PnWModel.Standards.AS7101_2021
                    ' Algebraic inverse of the AS7101 sag formula, returning the total separation
                    ' L = 0.75·√Sag + U²/20000.
                    Length = CSng(0.75 * SagVertical ^ 0.5 + U ^ 2 / 20000.0)
                Case PnWModel.Standards.NESC2023
                Case Else
                    ' Rebuilds the diagonal length from sag plus insulator length and squares it,
                    ' so the vertical component can be subtracted next. Example: U=33, k=0.4,
                    ' SagVertical=3.3025, LengthInsulator=0.5 gives (0.22+0.4·1.95)^2 = 1.
                    Xarm = CSng(((U / 150) + k * ((SagVertical + LengthInsulator) ^ 0.5)) ^ 2)
                    Xarm = CSng(Xarm - Math.Pow((1.2 * SeparationVert), 2))
                    ' A negative remainder is clamped to 0, because Math.Pow of a negative number
                    ' with exponent 0.5 returns NaN.
                    If Xarm < 0 Then
                        Length = 0
                    Else
                        Length = CSng(Math.Pow(Xarm, 0.5))
                    End If
            End Select
            CalcXarm = CSng(Math.Round(Length, 2))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, [Assembly].GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            CalcXarm = 0
        End Try
    End Function
    Friend Sub Printout()
        Try
            Dim adoc As New Document
            Dim asec As New Section
            ' GetTempFileName creates an empty temp file; appending ".pdf" yields a different
            ' path, which is where the report is saved.
            Dim afile As String = System.IO.Path.GetTempFileName & ".pdf"
            ' Get style definitions
            With adoc.Info
                .Author = "SylaVia"
                .Title = "Conductor Spacing"
            End With
            Dim misc As New PnWModel.clsMisc
            ' Styles must exist before AddContent runs, because it refers to "Title", "norm-bold"
            ' and "norm-c" by name.
            misc.DefineStyles(adoc)
            'Build the content
            asec = adoc.AddSection
            ' MigraDoc keeps the document's default page setup fixed, so the section gets a copy.
            asec.PageSetup = adoc.DefaultPageSetup.Clone()
            asec.PageSetup.PageFormat = PageFormat.A4
            asec.PageSetup.LeftMargin = Unit.FromCentimeter(2)
            asec.PageSetup.RightMargin = Unit.FromCentimeter(1)

            AddContent(asec)

            Dim printer As PdfDocumentRenderer
            ' The True argument asks the renderer for Unicode text, which the degree signs and
            ' other non-ASCII characters in the content need.
            printer = New PdfDocumentRenderer(True)
            printer.Document = adoc
            printer.RenderDocument()
            printer.PdfDocument.Save(afile)

            ' Opens whichever file AddOptions returns: either the plain report or a merged copy
            ' with the options pages added.
            System.Diagnostics.Process.Start(AddOptions(afile))

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the title, footer, two input tables and the sag line to the section. An exception
    ''' partway through shows a message, and the document keeps only the content added so far.
    ''' </summary>
    Private Sub AddContent(asec As Section)
        Dim aid As String = ""
        Try
            Dim atab As Tables.Table
            Dim arow As Tables.Row
            Dim acell As Tables.Cell
            Dim aPara As Paragraph

            Dim testTemp As String = ""
            ' testTemp appears only in the sag heading; for NESC2023 it stays empty.
            Select Case PnWModel.clspnwmodel.StandardToUse
                Case PnWModel.Standards.NESC2023
                Case PnWModel.Standards.AS7101_2021
                    testTemp = "35°C"
                Case Else
                    testTemp = "50°C"
            End Select

            With asec
                Dim atitle As String = "Conductor Spacing"
                .AddParagraph(atitle, "Title")
                ' Footer
                Dim ver As String = "v" & CType(PnWModel.clspnwmodel.CommonInfo, Dictionary(Of String, Object))("version").ToString
                ver = ver & "/" & [Assembly].GetExecutingAssembly().GetName().Version.ToString
                aPara = New Paragraph
                aPara.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                aPara.AddTab()
                aPara.AddTab()
                aPara.AddText("Report by Poles 'n' Wires " & ver & " #" & PnWModel.clsGlobalProperties.LicenceFileValues("serial"))
                .Footers.Primary.Add(aPara)

                ' Project
                .AddParagraph("Project name: " & ProjName, "norm-bold")
                .AddParagraph(" ", "title")
                atab = .AddTable
                With atab
                    .BottomPadding = Unit.FromMillimeter(2)
                    .AddColumn(Unit.FromCentimeter(8))
                    .AddColumn(Unit.FromCentimeter(2))
                    arow = .AddRow
                    arow.Shading.Color = Colors.PaleGreen
                    acell = arow.Cells(0)
                    ' MergeRight=1 makes the header cell span both columns of the table.
                    acell.MergeRight = 1
                    acell.Style = "norm-c"
                    acell.AddParagraph("Line Orientation")
                    arow = .AddRow
                    acell = arow.Cells(0)
                    acell.AddParagraph("Horizontal separation distance @ Pole 1")
                    acell = arow.Cells(1)
                    acell.AddParagraph(X.ToString())

                    arow = .AddRow
                    acell = arow.Cells(0)
                    acell.AddParagraph("Vertical separation distance @ Pole 1")
                    acell = arow.Cells(1)
                    acell.AddParagraph(Y.ToString())

                    arow = .AddRow
                    acell = arow.Cells(0)
                    acell.AddParagraph("Horizontal separation distance @ Pole 2")
                    acell = arow.Cells(1)
                    acell.AddParagraph(X1.ToString())

                    arow = .AddRow
                    acell = arow.Cells(0)
                    acell.AddParagraph("Vertical separation distance @ Pole 2")
                    acell = arow.Cells(1)
                    acell.AddParagraph(Y1.ToString())
                    ' The box covers 2 columns and 5 rows: the header plus the four separation
                    ' rows.
                    .SetEdge(0, 0, 2, 5, Tables.Edge.Box, BorderStyle.Single, Unit.FromMillimeter(0.1))
                End With
                ' Context
                .AddParagraph(" ", "title")
                atab = .AddTable
                With atab
                    .BottomPadding = Unit.FromMillimeter(2)
                    .AddColumn(Unit.FromCentimeter(8))
                    .AddColumn(Unit.FromCentimeter(2))
                    arow = .AddRow
                    arow.Shading.Color = Colors.PaleGreen
                    acell = arow.Cells(0)
                    acell.MergeRight = 1
                    acell.Style = "norm-c"
                    acell.AddParagraph("Line Parameters")
                    ' iRow counts the rows added so far, starting with the header, so the border
                    ' below encloses 2 rows for AS7101 and NESC2023 and 4 rows otherwise.
                    Dim iRow As Short = 1
                    arow = .AddRow
                    acell = arow.Cells(0)
                    acell.AddParagraph("RMS voltage between conductors")
                    acell = arow.Cells(1)
                    acell.AddParagraph(U.ToString & " kV")
                    iRow += 1
                    Select Case PnWModel.clspnwmodel.StandardToUse
                        Case PnWModel.Standards.AS7101_2021
                        Case PnWModel.Standards.NESC2023
                        Case Else
                            arow = .AddRow
                            acell = arow.Cells(0)
                            acell.AddParagraph("Conductor separation constant")
                            acell = arow.Cells(1)
                            acell.AddParagraph(k.ToString)
                            iRow += 1
                            arow = .AddRow
                            acell = arow.Cells(0)
                            acell.AddParagraph("Suspension insulator length")
                            acell = arow.Cells(1)
                            acell.AddParagraph(LengthInsulator.ToString)
                            iRow += 1
                    End Select
                    .SetEdge(0, 0, 2, iRow, Tables.Edge.Box, BorderStyle.Single, Unit.FromMillimeter(0.1))
                End With


                .AddParagraph(" ", "title")
                .AddParagraph("Maximum sag result (located midspan at " & testTemp & " in still air)")
                ' The sag is recalculated from the current fields at print time rather than taken
                ' from an earlier result.
                .AddParagraph("Maximum allowable conductor sag: " & calcSag().ToString & " m", "norm-bold")

            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; content")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the path to open: the original file when the "printoptions" setting is off, or a new
    ''' merged PDF when it is on. Returns Nothing if an exception is caught.
    ''' </summary>
    Private Function AddOptions(aFile As String) As String
        Dim ret As String = ""
        Try
            If PnWModel.clspnwmodel.GetPnWOpt("misc", "printoptions") Then
                Dim test As New PNWReports.Structures.PNWDocument("")
                Dim tempFile = System.IO.Path.GetTempFileName & ".pdf"
                test.Add(Structures.OptionsReport())
                test.Render(tempFile)

                Dim Output As PdfSharp.Pdf.PdfDocument
                ' Both PDFs are opened in Import mode, which PdfSharp requires before their pages
                ' can be added to another document.
                Dim doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(aFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Dim toAppend As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(tempFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Output = New PdfSharp.Pdf.PdfDocument()
                ' Report pages are copied first and the options pages after them, so the report
                ' keeps its page order at the front.
                For i As Short = 0 To doc.PageCount - 1
                    Dim page As PdfSharp.Pdf.PdfPage
                    page = doc.Pages(i)
                    Output.AddPage(page)
                Next
                For i As Short = 0 To toAppend.PageCount - 1
                    Dim page As PdfSharp.Pdf.PdfPage
                    page = toAppend.Pages(i)
                    Output.AddPage(page)
                Next
                ' The merged output goes to a new path next to the report, leaving the original
                ' report file unchanged.
                ret = aFile & ".options.pdf"
                Output.Save(ret)
            Else
                ret = aFile
            End If
            Return ret
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
End Class
