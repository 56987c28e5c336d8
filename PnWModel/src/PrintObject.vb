Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering


''' <summary>
''' Base for printable lists. A subclass supplies AddContent, and Printout builds the document,
''' renders it to a temporary PDF and opens it.
''' </summary>
Public MustInherit Class PrintObject

    Protected Sub New()

    End Sub

    ''' <summary>Description: to be implemented onto a list object that provides content for  printing</summary>
    ''' <param name="aSection">The section on which the content is to be placed</param>
    ''' <remarks>Implementation would probably involve ,AddParagraph(), AddTable() for each item of data</remarks>
    Protected MustOverride Sub AddContent(ByRef aSection As Section)

    ''' <summary>Description: create a MigraDoc  'Document' using the content in 'AddContent', and open it as a PDF</summary>
    ''' <param name="PDFReportTitle">Title of the pdf document</param>
    Public Sub Printout(ByVal PDFReportTitle As String)

        ' Any failure while building, rendering, saving or opening is shown in a message box and
        ' not rethrown, so callers cannot tell whether a PDF appeared.
        Try
            'Create a MigraDoc mdDocument
            Dim mdDocument As New Document
            ' This Section is replaced by the one AddSection returns. Only the returned section
            ' belongs to the document.
            Dim aSection As New Section

            'PDF file to be opened with a pdfviewer
            Dim PDFfile As String = System.IO.Path.GetTempFileName() & ".pdf" ' C:\Users\<uid>\AppData\Local\Temp\tmp####.tmp.pdf
            'Set some mdDocument properties
            With mdDocument.Info
                .Author = "SylaVia" 'faster just to hard-code it
                .Title = PDFReportTitle
            End With
            'define styles
            Dim clsm As New clsMisc
            ' Styles are defined before any content is added, so named styles such as "Title"
            ' already exist when paragraphs use them.
            clsm.DefineStyles(mdDocument)
            'Add a section to the mdDocument
            aSection = mdDocument.AddSection()
            ' MigraDoc keeps the document's default page setup fixed, so the section gets a copy
            ' set to A4 and these margins.
            aSection.PageSetup = mdDocument.DefaultPageSetup.Clone()
            aSection.PageSetup.PageFormat = PageFormat.A4
            aSection.PageSetup.LeftMargin = Unit.FromCentimeter(2.0)
            aSection.PageSetup.RightMargin = "1cm"

            'Add the content
            AddContent(aSection)

            'Make a renderer, and tell it our mdDocument
            Dim pdfRenderer As New MigraDoc.Rendering.PdfDocumentRenderer(True)
            pdfRenderer.Document = mdDocument

            ' RenderDocument must run before PdfDocument is saved, because the PDF is produced by
            ' rendering.
            pdfRenderer.RenderDocument()
            pdfRenderer.PdfDocument.Save(PDFfile)
            ' The file opens with whatever program Windows associates with .pdf. The temporary
            ' file is not deleted here.
            Process.Start(PDFfile)
        Catch Excppt As Exception
            MsgBox(Excppt.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>Creates Headings and Footers attached to 'aSection' - which is a 'Document' obtained from MigraDoc</summary>
    ''' <param name="aSection">The 'Section' being worked on. It gets the Heading content added to it</param>
    ''' <param name="ReportHeader">The content of the Heading</param>
    ''' <remarks>Heading paragraph is of type title but adds nothing to look</remarks>
    Protected Sub InsertHeadingAndFooter(ByRef aSection As Section, ReportHeader As String)
        ' On failure the section may be left with a heading and no footer, since the error is only
        ' shown, not rethrown.
        Try
            With aSection
                ' set heading ; style "Title" doesn't show with MigraDoc version 7.3.004
                .AddParagraph(ReportHeader, "Title")
                ' set footings
                Dim PnwVersion As String = "v" & clspnwmodel.CommonInfo("version").ToString()
                ' The footer text is built as its own paragraph and then attached to the primary
                ' footer.
                Dim FooterParagraph As New Paragraph
                FooterParagraph.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                FooterParagraph.AddTab() : FooterParagraph.AddTab()
                FooterParagraph.AddText("Report by " & "Poles 'n' Wires " & PnwVersion & " #" & clsGlobalProperties.LicenceFileValues("serial"))
                ' attach footer paragraph to a footer
                .Footers.Primary.Add(FooterParagraph)
            End With
        Catch Excppt As Exception
            MsgBox(Excppt.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>Adds to a 'Table' a string in each column of the new row</summary>
    ''' <param name="tabl">Reference to the 'Table' to which the row is to be added</param>
    ''' <param name="things">List of items of type string that are inserted into the cells of the one row</param>
    ''' <remarks>tabl.columns.count values are taken off list 'things', in order used, to place in the cells of the latest row</remarks>
    Protected Sub AddaRow(ByRef tabl As Table, ParamArray things() As String)
        ' The row is added before the cells are filled. If things has fewer items than the table
        ' has columns, things(i) throws after the row already exists, e.g. 3 columns with ("a",
        ' "b") leaves a row whose third cell is empty. Extra items are ignored.
        Dim thisRow As Row = tabl.AddRow()
        For i As Int16 = 0 To tabl.Columns.Count - 1
            Dim thisCell As Cell = thisRow.Cells(i)
            thisCell.AddParagraph(things(CInt(i)))
        Next
    End Sub

End Class
