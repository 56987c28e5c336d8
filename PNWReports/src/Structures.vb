Namespace Structures

    ''' <summary>
    ''' The report document of the options pages and the module reports: sections of blocks,
    ''' rendered to a PDF file with MigraDoc. A block is a MigraDoc paragraph or table (e.g. from
    ''' ColumnSpan) or a WPF flow Paragraph or Table (PNWCommon.FlowStructures: P, Table); the WPF
    ''' ones are read late-bound, so this part needs no WPF to load.
    ''' </summary>
    Public Module ReportStructures

        ''' <summary>Width of the text on the page: A4 less the 2 cm left and 1 cm right margins.</summary>
        Private Const TextWidthCm As Double = 18

        Public Class PNWDocument
            Private ReadOnly Sections As New List(Of Section)
            Private ReadOnly Title As String

            ''' <summary>Size in points of the body text; the headings scale with it.</summary>
            Public Property FontSize As Single = 12

            Public Sub New(ByVal Title As String)
                Me.New(True, Title)
            End Sub

            ''' <summary>
            ''' Unicode asks for text outside the Windows code page (e.g. the subscript t of hₜ);
            ''' PDFsharp 6 renders all text as Unicode, so both forms render alike.
            ''' </summary>
            Public Sub New(ByVal Unicode As Boolean, ByVal Title As String)
                Me.Title = Title
            End Sub

            ''' <summary>
            ''' A section that could not be built (Nothing) adds nothing.
            ''' </summary>
            Public Sub Add(ByVal aSection As Section)
                If aSection IsNot Nothing Then Sections.Add(aSection)
            End Sub

            ''' <summary>
            ''' Writes the PDF. The first section, and each one with BreakPageBefore, starts a new
            ''' page with its own footer; the others follow on. A document with nothing added still
            ''' gives one blank page, so the file can be opened and merged.
            ''' </summary>
            Public Sub Render(ByVal Filename As String)
                SetFontResolver()
                Dim doc As New Document
                doc.Info.Title = Title
                doc.Info.Author = "SylaVia"
                DefineStyles(doc)

                Dim mSect As MigraDoc.DocumentObjectModel.Section = Nothing
                For Each aSection In Sections
                    If mSect Is Nothing OrElse aSection.BreakPageBefore Then
                        mSect = AddSection(doc)
                        AddFooter(mSect, aSection.Footer)
                    End If
                    For Each block In aSection.Blocks
                        AddBlock(mSect, block)
                    Next
                Next
                If mSect Is Nothing Then AddSection(doc)

                Dim renderer As New PdfDocumentRenderer()
                renderer.Document = doc
                renderer.RenderDocument()
                renderer.PdfDocument.Save(Filename)
            End Sub

            Private Sub DefineStyles(ByVal doc As Document)
                Dim style As Style = doc.Styles("Normal")
                style.Font.Name = "Times New Roman"
                style.Font.Size = FontSize

                ' Date and time, page number and the section's text on the 8 cm and 16.5 cm stops.
                style = doc.Styles("Footer")
                style.ParagraphFormat.AddTabStop("8cm", TabAlignment.Center)
                style.ParagraphFormat.AddTabStop("16.5cm", TabAlignment.Right)
                style.Font.Size = 8

                ' The heading styles of PNWCommon's Styles.xaml: 18 and 15 against its 12 body size.
                style = doc.Styles.AddStyle("subheader", "Normal")
                style.Font.Size = FontSize * 1.5
                style.Font.Bold = True
                style.ParagraphFormat.SpaceAfter = 6
                style = doc.Styles.AddStyle("subsubheader", "Normal")
                style.Font.Size = FontSize * 1.25
                style.Font.Bold = True
                style.ParagraphFormat.SpaceBefore = 6
                style.ParagraphFormat.SpaceAfter = 3
            End Sub

            ''' <summary>
            ''' A4 with 2 cm and 1 cm side margins, as the module reports. MigraDoc 6 keeps its
            ''' default page setup fixed, so each section gets a changed copy.
            ''' </summary>
            Private Function AddSection(ByVal doc As Document) As MigraDoc.DocumentObjectModel.Section
                Dim mSect As MigraDoc.DocumentObjectModel.Section = doc.AddSection()
                mSect.PageSetup = doc.DefaultPageSetup.Clone()
                mSect.PageSetup.PageFormat = PageFormat.A4
                mSect.PageSetup.LeftMargin = Unit.FromCentimeter(2)
                mSect.PageSetup.RightMargin = Unit.FromCentimeter(1)
                Return mSect
            End Function

            Private Sub AddFooter(ByVal mSect As MigraDoc.DocumentObjectModel.Section, ByVal text As String)
                Dim p As New Paragraph
                p.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                p.AddTab()
                p.AddPageField()
                p.AddTab()
                p.AddText(text)
                mSect.Footers.Primary.Add(p)
            End Sub

            ''' <summary>
            ''' MigraDoc blocks are copied, so a section can be rendered more than once.
            ''' </summary>
            Private Sub AddBlock(ByVal mSect As MigraDoc.DocumentObjectModel.Section, ByVal block As Object)
                If TypeOf block Is DocumentObject Then
                    mSect.Elements.Add(CType(block, DocumentObject).Clone())
                ElseIf IsWpf(block, "System.Windows.Documents.Paragraph") Then
                    mSect.Elements.Add(FromWpfParagraph(block))
                ElseIf IsWpf(block, "System.Windows.Documents.Table") Then
                    AddWpfTable(mSect, block)
                End If
            End Sub

            Private Function FromWpfParagraph(ByVal wpf As Object) As Paragraph
                Dim p As New Paragraph
                For Each inline In wpf.Inlines
                    If IsWpf(inline, "System.Windows.Documents.Run") Then
                        Dim ft As FormattedText = p.AddFormattedText(inline.Text)
                        ' Bold and size come from the run's style or from its cell (table headings).
                        ft.Bold = inline.FontWeight.ToString = "Bold"
                        ' WPF's body text is 12 px: 18 and 15 px headings come out 1.5 and 1.25 times.
                        ft.Size = Unit.FromPoint(FontSize * CDbl(inline.FontSize) / 12)
                    ElseIf IsWpf(inline, "System.Windows.Documents.LineBreak") Then
                        p.AddLineBreak()
                    End If
                Next
                Return p
            End Function

            ''' <summary>
            ''' Star columns share the text width by their weights ({2, 1} gives 12 cm and 6 cm);
            ''' auto columns take one share each. A cell spanning columns is merged right; cells
            ''' beyond the last column are left out. Half the WPF cell spacing pads each cell.
            ''' </summary>
            Private Sub AddWpfTable(ByVal mSect As MigraDoc.DocumentObjectModel.Section, ByVal wpf As Object)
                Dim t As Table = mSect.AddTable()
                Dim pad As Unit = Unit.FromPoint(wpf.CellSpacing * 0.75 / 2)
                t.TopPadding = pad
                t.BottomPadding = pad
                t.LeftPadding = pad
                t.RightPadding = pad

                Dim weights As New List(Of Double)
                For Each col In wpf.Columns
                    weights.Add(If(col.Width.IsStar, col.Width.Value, 1))
                Next
                Dim total As Double = weights.Sum
                For Each w In weights
                    t.AddColumn(Unit.FromCentimeter(TextWidthCm * w / total))
                Next

                For Each group In wpf.RowGroups
                    For Each wrow In group.Rows
                        Dim r As Row = t.AddRow()
                        Dim c As Integer = 0
                        For Each wcell In wrow.Cells
                            If c >= weights.Count Then Exit For
                            Dim span As Integer = Math.Min(wcell.ColumnSpan, weights.Count - c)
                            If span > 1 Then r.Cells(c).MergeRight = span - 1
                            For Each wblock In wcell.Blocks
                                If IsWpf(wblock, "System.Windows.Documents.Paragraph") Then r.Cells(c).Add(FromWpfParagraph(wblock))
                            Next
                            c += span
                        Next
                    Next
                Next
            End Sub

            Private Shared Function IsWpf(ByVal o As Object, ByVal fullName As String) As Boolean
                Dim t As Type = o?.GetType
                Do While t IsNot Nothing
                    If t.FullName = fullName Then Return True
                    t = t.BaseType
                Loop
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Part of a report: blocks added in order. The text given (the program version, or a
        ''' title) goes in the footer of the pages the section starts.
        ''' </summary>
        Public Class Section
            Friend ReadOnly Footer As String
            Friend ReadOnly Blocks As New List(Of Object)

            Public Property BreakPageBefore As Boolean

            Public Sub New(ByVal Footer As String)
                Me.Footer = Footer
            End Sub

            Public Sub Add(ByVal Block As Object)
                Blocks.Add(Block)
            End Sub

            ''' <summary>
            ''' Renders this section alone to a temporary PDF, opens it in the PDF viewer when Open
            ''' is True, and returns its path.
            ''' </summary>
            Public Function Save(ByVal Open As Boolean) As String
                Dim doc As New PNWDocument("")
                doc.Add(Me)
                Dim Filename As String = IO.Path.GetTempFileName.Replace(".tmp", ".pdf")
                doc.Render(Filename)
                If Open Then Process.Start(Filename)
                Return Filename
            End Function
        End Class

        ''' <summary>
        ''' A paragraph across the whole text width in the named style (e.g. "subheader").
        ''' </summary>
        Public Function ColumnSpan(ByVal text As String, ByVal style As String) As Paragraph
            Dim p As New Paragraph
            p.AddText(text)
            p.Style = style
            Return p
        End Function

    End Module

End Namespace
