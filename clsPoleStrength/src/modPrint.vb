' Builds a PDF pole-strength report with MigraDoc from the module-level pole fields and the text
' of controls on a frmMain form, then saves it to a given path or opens a temporary PDF. Printout
' first stores the method flag, form and version string in module fields, then AddContent reads
' them to add the title, footer, pole table, results and cross-section table, and for the limit
' state method a table of factors. Images are written to temporary files listed in tmpFiles, which
' Printout deletes only after rendering. Version2 stores the shared globals object in the module
' and opens either frmMain or a WPF window.
Option Compare Text
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports System.IO
Imports MigraDoc.Rendering
Imports System.Reflection
Imports MigraDoc.DocumentObjectModel.Styles
Imports MigraDoc.DocumentObjectModel.Shapes
Imports PnWCommon2.modMisc

''' <summary>
''' Module-level state is shared by all calls, so the pole fields below must be set before Printout
''' runs.
''' </summary>
Module PoleReport
#Region "Print"
    ''' <summary>
    ''' True selects limit state output; AddContent reads it for the title and the extra factor
    ''' table.
    ''' </summary>
    Private isLS As Boolean
    Private aForm As frmMain
    Private sVers As String
    ''' <summary>
    ''' Temporary files created during one Printout call; they must outlive rendering because
    ''' MigraDoc reads images by path when the document is rendered.
    ''' </summary>
    Private tmpFiles As New System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' With no Filenm the report goes to a temporary PDF that is opened with the default viewer;
    ''' with a Filenm it is saved there silently.
    ''' </summary>
    Public Sub Printout(ByVal LS As Boolean, ByVal theForm As frmMain, ByVal sVer As String, Optional Filenm As String = "")
        Try
            Dim doc As New Document
            Dim sec As Section
            Dim FileName As String

            If Filenm <> "" Then
                FileName = Filenm
            Else
                ' GetTempFileName creates an empty file, so it is queued for deletion; only that
                ' base name is queued, so the .pdf that Process.Start opens stays on disk.
                Dim sTmp As String = Path.GetTempFileName
                tmpFiles.Add(sTmp)
                FileName = sTmp & ".pdf"
            End If

            ' These must be set before AddContent, which reads them instead of taking parameters.
            isLS = LS
            aForm = theForm
            sVers = sVer

            With doc.Info
                .Author = "SylaVia"
                .Title = "Pole strength report"
            End With

            DefineStyles(doc)

            doc.DefaultPageSetup.PageFormat = PageFormat.A4
            doc.DefaultPageSetup.LeftMargin = Unit.FromCentimeter(2)

            doc.DefaultPageSetup.RightMargin = "1cm"
            sec = doc.AddSection
            ' AddContent catches its own errors, so a failure part way through still lets a
            ' partial document render and save here.
            AddContent(sec)

            ' The renderer is built for Unicode with every font embedded, so the PDF does not
            ' depend on fonts installed where it is opened.
            Dim PDFrenderer As MigraDoc.Rendering.PdfDocumentRenderer = New PdfDocumentRenderer(True, pdfsharp.Pdf.PdfFontEmbedding.Always)
            PDFrenderer.Document = doc
            PDFrenderer.RenderDocument()
            PDFrenderer.PdfDocument.Save(FileName)
            If Filenm = "" Then Process.Start(FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report")
        Finally
            ' Each delete is tried separately so one locked or missing file does not stop the
            ' rest, and the list is cleared so the next call starts empty.
            For Each f As String In tmpFiles
                Try
                    File.Delete(f)
                Catch
                End Try
            Next
            tmpFiles.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Fills one section top to bottom; the order of AddParagraph and AddTable calls is the order
    ''' the content appears on the page.
    ''' </summary>
    Private Sub AddContent(ByVal asec As Section)
        Try
            Dim sTxt = ""

            With asec
                Dim sHead As String
                If isLS Then
                    sHead = "Pole strength Report (Limit state method)"
                Else
                    sHead = "Pole strength Report (Working stress method)"
                End If

                .AddParagraph(sHead, "Title")

                ' Add footer
                Dim paraHead As New Paragraph
                ' The footer is a single paragraph holding the timestamp, the version with the
                ' licence serial, and the logo image.
                paraHead.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                paraHead.AddTab()
                paraHead.AddTab()
                ' Globals is late bound, so if it is Nothing or lacks LicenceFileValues this
                ' throws and the catch below ends the content early.
                paraHead.AddText("Report by Poles 'n' Wires " & sVers & " #" & Globals.LicenceFileValues.Item("serial"))

                ' The logo resource is copied to a temporary PNG because MigraDoc images are added
                ' by file path; both the empty temp file and the .png are queued for deletion.
                Dim bmp As New Bitmap(My.Resources.logo30mm600dpi)
                Dim Filnm As String = Path.GetTempFileName
                tmpFiles.Add(Filnm)
                Filnm &= ".png"
                tmpFiles.Add(Filnm)
                bmp.Save(Filnm, System.Drawing.Imaging.ImageFormat.Png)
                bmp.Dispose()
                Dim img As Shapes.Image = paraHead.AddImage(Filnm)
                img.LockAspectRatio = True
                img.Height = "15mm"
                .Footers.Primary.Add(paraHead)

                ' Five columns: labels in columns 0 and 3, values in 1 and 4, with column 2 left
                ' empty as a gap.
                Dim table As Table = .AddTable
                table.AddColumn("3cm")
                table.AddColumn(Unit.FromCentimeter(2))
                table.AddColumn(Unit.FromCentimeter(4))
                table.AddColumn(Unit.FromCentimeter(5))
                table.AddColumn(Unit.FromCentimeter(3))

                Dim Row1 As Row
                Dim cell1 As Cell
                Dim data As String

                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("Pole ID")
                cell1 = Row1.Cells(1)
                cell1.AddParagraph(PoleId)

                cell1 = Row1.Cells(3)
                cell1.AddParagraph("Species code")
                cell1 = Row1.Cells(4)
                data = sSpecies
                cell1.AddParagraph(data)

                Dim Sp As Structures.modStructures.aSpecies
                ' An unknown species code falls back to a new aSpecies, so the name cell shows
                ' that structure's default Desc instead of failing.
                Dim aa = BririRex.clsBririRex.SpeciesDB.Item(data)
                If aa Is Nothing Then
                    Dim b As New Structures.modStructures.aSpecies
                    Sp = b
                Else
                    Sp = aa
                End If

                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("Length")
                cell1 = Row1.Cells(1)
                cell1.AddParagraph(sLen.ToString)
                cell1 = Row1.Cells(3)
                cell1.AddParagraph("Species name")
                cell1 = Row1.Cells(4)
                data = Sp.Desc
                cell1.AddParagraph(data)

                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("Sunk")
                cell1 = Row1.Cells(1)
                cell1.AddParagraph(sSunk.ToString)
                cell1 = Row1.Cells(3)
                cell1.AddParagraph("Density")
                cell1 = Row1.Cells(4)
                data = aForm.txtDens.Text
                cell1.AddParagraph(data)

                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("Height")
                cell1 = Row1.Cells(1)
                cell1.AddParagraph(_poleHeight)
                cell1 = Row1.Cells(3)
                cell1.AddParagraph("Diameter taper")
                cell1 = Row1.Cells(4)
                data = aForm.txtDiamtaper.Text
                cell1.AddParagraph(data)

                Row1 = table.AddRow
                cell1 = Row1.Cells(3)
                cell1.AddParagraph("Mid length taper")
                cell1 = Row1.Cells(4)
                data = aForm.txtMidtaper.Text
                cell1.AddParagraph(data)

                ' Draw cross section
                .AddParagraph("", "Title")
                ' A second temporary PNG holds the cross-section picture chosen below; the bmp
                ' variable is reused after the logo was disposed.
                Filnm = Path.GetTempFileName
                tmpFiles.Add(Filnm)
                Filnm &= ".png"
                tmpFiles.Add(Filnm)

                ' Slots 1 to 5 feed the label and value cells of rows 1 to 5 of the results table;
                ' slot 0 is never printed and unused slots print as blank cells.
                Dim Data1(5) As String
                Dim Label(5) As String
                Data1 = {"", "", "", "", "", ""}
                Label = {"", "Ground diameter", "", "", "", ""}

                Data1(1) = GndDiam.ToString

                ' For example GndSection 3 fills slots 1 to 3 with ground diameter, solid and
                ' decay, leaving rows 4 and 5 of the cross-section column empty.
                If GndSection = 1 Then  ' Solid
                    sTxt += "Solid (round)"
                    bmp = New Bitmap(My.Resources.Solid)

                ElseIf GndSection = 2 Then  ' Central decay
                    sTxt += "Centre decay"
                    bmp = New Bitmap(My.Resources.Central1)

                    Data1(2) = Solid1.ToString
                    Data1(3) = Solid2.ToString
                    Label(2) = "Solid 1"
                    Label(3) = "Solid 2"

                ElseIf GndSection = 3 Then  ' One side decay
                    sTxt += "Single sided decay"
                    bmp = New Bitmap(My.Resources.OneSide)
                    Data1(2) = Solid1.ToString
                    Data1(3) = Decay1.ToString
                    Label(2) = "Solid"
                    Label(3) = "Decay"

                ElseIf GndSection = 4 Then  ' two sides decay
                    sTxt += "Double sided decay"
                    bmp = New Bitmap(My.Resources.TwoSide)
                    Data1(2) = Solid1.ToString
                    Data1(4) = Solid2.ToString
                    Data1(3) = Decay1.ToString
                    Data1(5) = Decay2.ToString

                    Label(2) = "Solid 1"
                    Label(3) = "Decay 1"
                    Label(4) = "Solid 2"
                    Label(5) = "Decay 2"
                Else
                    sTxt += "Solid (rectangular)"
                    bmp = New Bitmap(My.Resources.sq2)
                    Data1(1) = GndDiam.ToString
                    Data1(2) = Solid1.ToString
                    Label(1) = "Face"
                    Label(2) = "Side"
                End If


                bmp.Save(Filnm, System.Drawing.Imaging.ImageFormat.Png)
                bmp.Dispose()

                ' Six columns: result labels in 0, Load 1 and Load 2 values in 1 and 2, a gap in
                ' 3, and the cross-section label and value in 4 and 5.
                table = .AddTable
                table.BottomPadding = Unit.FromMillimeter(2)
                table.AddColumn(Unit.FromCentimeter(4))
                table.AddColumn(Unit.FromCentimeter(2))
                table.AddColumn(Unit.FromCentimeter(2))
                table.AddColumn("2cm")
                table.AddColumn("4cm")
                table.AddColumn("4cm")

                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("RESULTS")
                cell1.VerticalAlignment = VerticalAlignment.Top
                cell1 = Row1.Cells(4)
                cell1.AddParagraph("Cross section")
                cell1 = Row1.Cells(5)
                cell1.AddParagraph(sTxt)
                Dim img1 As Shapes.Image = cell1.AddImage(Filnm)
                img1.LockAspectRatio = True
                img1.Height = "8mm"

                ' Rows are added in a fixed order (0 header, 1 load titles, 2 tip capacity, 3
                ' bending moment, 4 and 5 extra section values); the SetEdge calls and the limit
                ' state branch address them by these indices.
                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1 = Row1.Cells(1)
                cell1.AddParagraph("Load 1")
                cell1.Shading.Color = Colors.PaleGreen
                cell1 = Row1.Cells(2)
                cell1.AddParagraph("Load 2")
                cell1.Shading.Color = Colors.PaleGreen

                cell1 = Row1.Cells(4)
                cell1.AddParagraph(Label(1))
                cell1 = Row1.Cells(5)
                cell1.AddParagraph(Data1(1))


                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("Max tip capacity")
                cell1 = Row1.Cells(1)
                cell1.AddParagraph(aForm.lblResult1.Text)
                cell1 = Row1.Cells(2)
                cell1.AddParagraph(aForm.lblResult2.Text)

                cell1 = Row1.Cells(4)
                cell1.AddParagraph(Label(2))
                cell1 = Row1.Cells(5)
                cell1.AddParagraph(Data1(2))

                Row1 = table.AddRow
                cell1 = Row1.Cells(0)
                cell1.AddParagraph("Bending moment")
                cell1 = Row1.Cells(1)
                cell1.AddParagraph(aForm.lblBM1.Text)
                cell1 = Row1.Cells(2)
                cell1.AddParagraph(aForm.lblBM2.Text)

                cell1 = Row1.Cells(4)
                cell1.AddParagraph(Label(3))
                cell1 = Row1.Cells(5)
                cell1.AddParagraph(Data1(3))

                Row1 = table.AddRow
                cell1 = Row1.Cells(4)
                cell1.AddParagraph(Label(4))
                cell1 = Row1.Cells(5)
                cell1.AddParagraph(Data1(4))

                Row1 = table.AddRow
                cell1 = Row1.Cells(4)
                cell1.AddParagraph(Label(5))
                cell1 = Row1.Cells(5)
                cell1.AddParagraph(Data1(5))

                ' SetEdge takes start column, start row, column count and row count, so this boxes
                ' columns 1 and 2 over rows 1 to 3, covering the load titles and both result rows.
                table.SetEdge(1, 1, 2, 3, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
                ' Boxes column 0 over rows 2 and 3, the two result labels, to line up with the
                ' value box.
                table.SetEdge(0, 2, 1, 2, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))

                If isLS = False Then
                    .AddParagraph("", "Title")
                Else
                    ' Rows 4 and 5 already exist for section values 4 and 5, so the vertical
                    ' strength result is placed in their left columns rather than in new rows.
                    Row1 = table.rows(4)
                    cell1 = Row1.Cells(0)
                    cell1.AddParagraph("")

                    Row1 = table.Rows(5)
                    cell1 = Row1.Cells(0)
                    cell1.AddParagraph("Vertical strength")
                    cell1 = Row1.Cells(1)
                    cell1.AddParagraph(aForm.lblVertResult.Text)
                    ' Boxes columns 0 and 1 of row 5 only, framing the vertical strength label and
                    ' value.
                    table.SetEdge(0, 5, 2, 1, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
                    .AddParagraph("", "Title")

                    .AddParagraph("Factors used in the calculation")

                    table = .AddTable
                    table.BottomPadding = Unit.FromMillimeter(1)

                    table.AddColumn(Unit.FromCentimeter(4))
                    table.AddColumn(Unit.FromCentimeter(2))
                    Row1 = table.AddRow
                    Row1.Shading.Color = Colors.PaleGreen
                    cell1 = Row1.Cells(0)
                    cell1.AddParagraph("Factor")
                    cell1 = Row1.Cells(1)
                    cell1.AddParagraph("Value")

                    ' Ctrl and Labl are paired by index and must stay the same length and order;
                    ' the loop runs over Ctrl, so a shorter Labl would throw.
                    Dim Ctrl() As Control = {aForm.txtPhi, aForm.txtDur1, aForm.txtDur2, aForm.txtDegrad, aForm.txtImm, aForm.txtBend, aForm.txtCompshave, aForm.txtAddLoad, aForm.txtComp, aForm.txtEffectLen}
                    Dim Labl() As String = {"Ø", "Duration 1", "Duration 2", "Degradation", "Immaturity", "Bending", "Shaved", "Additional load", "Compression", "Effective length"}

                    For x As Short = 0 To Ctrl.Length - 1
                        Row1 = table.AddRow
                        cell1 = Row1.Cells(0)
                        cell1.AddParagraph(Labl(x))
                        cell1 = Row1.Cells(1)
                        Dim t1 As Control = Ctrl(x)
                        cell1.AddParagraph(t1.Text)
                    Next

                    Row1 = table.AddRow
                    cell1 = Row1.Cells(0)
                    cell1.AddParagraph("k12")
                    cell1 = Row1.Cells(1)
                    ' k12 is formatted to two decimals, so 0.857 prints as 0.86.
                    cell1.AddParagraph(aForm.k12.ToString("0.00"))
                    ' The box spans the header, the ten factor rows and the k12 row: 10 + 2 = 12
                    ' rows, 0 to 11, leaving the blank row added next outside it.
                    table.SetEdge(0, 0, 2, Ctrl.Length + 2, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))

                    Row1 = table.AddRow
                    cell1 = Row1.Cells(0)
                    cell1.AddParagraph("")
                End If

                ' The note matches the unit system the results were shown in, so the same numbers
                ' are not read in the wrong units.
                If BririRex.clsBririRex.Metric Then
                    data = "Units:" & vbCrLf & "Pole lengths: m" & vbCrLf & "section dimensions: mm" & vbCrLf & "Strengths: kN or kN.m"
                Else
                    data = "Units:" & vbCrLf & "Pole lengths: ft" & vbCrLf & "section dimensions: in" & vbCrLf & "Strengths: lb or ft.lb"
                End If
                .AddParagraph(data)

            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; content")
        End Try
    End Sub


    Private Sub ResizeImage(ByVal bm As Bitmap, ByVal newht As Single)
        Dim sngWidthActual As Int32
        Dim sngHeightActual As Int32
        Dim sngWidthNew As Int32
        Dim sngHeightNew As Int32
        Dim sngPropScale As Single
        Dim bm1 As Bitmap
        Dim grPhoto As Graphics
        bm1 = New Bitmap(sngWidthNew, sngHeightNew)
        grPhoto = Graphics.FromImage(bm1)
        grPhoto.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        grPhoto.DrawImage(bm, New Rectangle(0, 0, sngWidthNew, sngHeightNew), New Rectangle(0, 0, bm.Width, bm.Height), GraphicsUnit.Pixel)
        grPhoto.Dispose()
        bm.Dispose()
        bm1.Save("", System.Drawing.Imaging.ImageFormat.Jpeg)
        bm1.Dispose()
    End Sub

#End Region
    ''' <summary>
    ''' Inputs for the report, set by the caller before Printout; text fields default to empty and
    ''' numbers to zero.
    ''' </summary>
    Friend PoleId As String = ""
    Friend sSpecies As String = ""
    Friend sLen, sSunk, _poleHeight As Single
    Friend sRemarks As String = ""
    ''' <summary>
    ''' 1 solid, 2 centre decay, 3 one-sided decay, 4 two-sided decay; any other value prints as a
    ''' rectangular section.
    ''' </summary>
    Friend GndSection As Short
    Friend GndDiam, Solid1, Decay1, Solid2, Decay2 As Single
    Public bClose As Boolean
    ''' <summary>
    ''' Late-bound object supplied through the Version2 constructor; its members are only resolved
    ''' at run time.
    ''' </summary>
    Friend Globals As Object
End Module

''' <summary>
''' Entry point that hands the shared globals object to this module and opens the pole strength
''' window.
''' </summary>
Public Class Version2

    ''' <summary>
    ''' The argument is only stored, so passing it ByRef has no effect beyond that assignment.
    ''' </summary>
    Sub New(ByRef GlobalsClass As Object)
        Globals = GlobalsClass
    End Sub
    Public Sub LoadWindow()
        Try
            Globals.PoleStrengthClose = False
            Dim Pnw As New BririRex.clsBririRex
            ' The option defaults to 1; if reading or converting it throws, the Catch falls back
            ' to frmMain.
            Dim WindowToUse As Short = Pnw.GetPnWOpt("polestrength", "window", "1")
            Select Case WindowToUse
                Case 1  ' old
                    Dim a1 As New frmMain
                    a1.Show()
                Case 2  ' WPF
                    ' WPF windows need a single-threaded apartment, so the WPF window runs on its
                    ' own STA thread, where ShowDialog blocks only that thread and not the caller.
                    Dim thread = New Threading.Thread(AddressOf StartWPF)
                    thread.SetApartmentState(Threading.ApartmentState.STA)
                    thread.Start()
                Case Else   ' default is the old window
                    Dim a1 As New frmMain
                    a1.Show()
            End Select
        Catch ex As Exception
            Dim a1 As New frmMain
            a1.Show()
        End Try
    End Sub

    Private Sub StartWPF()
        Dim POLEWin As New MainWPF
        POLEWin.ShowDialog()
    End Sub
End Class
