' Builds WPF flow-document content whose look comes from named styles looked up in
' StylesDict.Styles when each element is created. Run and P wrap text into styled runs and
' paragraphs, and TableCell and TableCellGrid wrap a block into a styled cell. The nested Table
' class sets its column widths in its constructor and creates one row group, and every row-adding
' method puts its row into that group. Changing StylesDict.Styles affects only elements built
' after the change.
Imports System.Windows.Media
Imports System.Windows.Documents
Imports System.Windows

Public Module FlowStructures

#Region "runs"

    ''' <summary>
    ''' Creates a run with the style stored under the given key, which defaults to "default".
    ''' </summary>
    Function Run(text As String, Optional style As String = "default") As Run

        Dim newRun As New Run(text)
        newRun.Style = StylesDict.Styles(style)

        Return newRun

    End Function

#End Region

    Function UIContainer(child As UIElement) As InlineUIContainer

        Dim uic As New InlineUIContainer
        uic.Child = child

        Return uic

    End Function

#Region "paragraphs"

    ''' <summary>
    ''' Puts the style on the paragraph itself and leaves the inline as it was given.
    ''' </summary>
    Function P(data As Inline, Optional style As String = "default") As Paragraph

        Dim para As New Paragraph(data)
        para.Style = StylesDict.Styles(style)
        Return para
    End Function

    ''' <summary>
    ''' This overload puts the style on the inner Run, not on the paragraph, so P("x", "bold")
    ''' yields an unstyled paragraph holding a "bold" run.
    ''' </summary>
    Function P(data As String, Optional style As String = "default") As Paragraph

        Return New Paragraph(Run(data, style))

    End Function

#End Region

    ''' <summary>
    ''' Every constructor creates exactly one TableRowGroup, and every Add method writes into
    ''' RowGroups(0), so rows must go through these methods.
    ''' </summary>
    Public Class Table
        Inherits Documents.Table

#Region "constructors"

        ''' <summary>
        ''' Each column is sized to fit its content.
        ''' </summary>
        Public Sub New(cols As Integer)

            For i As Integer = 0 To cols - 1
                Me.Columns.Add(New TableColumn)
                Me.Columns(i).Width = GridLength.Auto
            Next

            Me.RowGroups.Add(New TableRowGroup)

        End Sub

        ''' <summary>
        ''' The integers become proportional star widths: {1, 2} gives the first column one third of
        ''' the table width and the second two thirds.
        ''' </summary>
        Public Sub New(cols As Integer())

            For i As Integer = 0 To cols.Length - 1
                Me.Columns.Add(New TableColumn)
                Me.Columns(i).Width = New GridLength(cols(i), GridUnitType.Star)
            Next

            Me.RowGroups.Add(New TableRowGroup)

        End Sub

        ''' <summary>
        ''' Each width is used unchanged, so auto, pixel and star columns can be mixed.
        ''' </summary>
        Public Sub New(cols As GridLength())

            For i As Integer = 0 To cols.Length - 1
                Me.Columns.Add(New TableColumn)
                Me.Columns(i).Width = cols(i)
            Next

            Me.RowGroups.Add(New TableRowGroup)

        End Sub
#End Region

        ''' <summary>
        ''' All other Add overloads build a row and end here.
        ''' </summary>
        Sub Add(Row As TableRow)
            Me.RowGroups(0).Rows.Add(Row)
        End Sub

        Sub Add(cells As String())

            Dim row As New TableRow
            For i As Integer = 0 To cells.Length - 1
                ' Each string becomes one cell with span 1, a "default" paragraph and the
                ' "tablecell" cell style.
                row.Cells.Add(TableCell(P(cells(i), "default"), "tablecell", 1))
            Next

            Me.Add(row)

        End Sub

        Sub Add(cells As List(Of String))

            Dim row As New TableRow
            For Each cell As String In cells
                row.Cells.Add(TableCell(P(cell, "default"), "tablecell", 1))
            Next

            Me.Add(row)

        End Sub

        Sub Add(cells As String(), style As String)

            Dim row As New TableRow
            For i As Integer = 0 To cells.Length - 1
                ' Same as the single-argument version, except that the caller chooses the cell
                ' style.
                row.Cells.Add(TableCell(P(cells(i), "default"), style, 1))
            Next

            Me.Add(row)

        End Sub

        ''' <summary>
        ''' sStyle is applied to the text run inside the cell; the cell itself always gets
        ''' "tablecell" plus the black grid border from TableCellGrid.
        ''' </summary>
        Sub AddGrid(cells As String(), Optional sStyle As String = "tablecell")

            Dim row As New TableRow
            For i As Integer = 0 To cells.Length - 1
                row.Cells.Add(TableCellGrid(P(cells(i), sStyle), "tablecell", 1))
            Next

            Me.Add(row)

        End Sub

        Sub AddHeading(data As String)
            Dim row As New TableRow
            Dim style As String
            ' The first row of the table gets "tableheadingfirst", and later headings get
            ' "tableheading".
            If Me.RowGroups(0).Rows.Count = 0 Then
                style = "tableheadingfirst"
            Else
                style = "tableheading"
            End If
            ' The heading spans every column: in a three-column table it gets ColumnSpan 3.
            row.Cells.Add(TableCell(P(data, "default"), style, Me.Columns.Count))
            Me.Add(row)

        End Sub


    End Class


    Function TableCell(data As Block, Optional style As String = "tablecell", Optional ColSpan As Integer = 1) As TableCell

        Dim tc As New TableCell(data)

        tc.ColumnSpan = ColSpan
        tc.Style = StylesDict.Styles(style)
        Return tc

    End Function

    ''' <summary>
    ''' The border is set after the style, and WPF local values take precedence over style setters,
    ''' so these cells get a black one-unit border whatever the style says.
    ''' </summary>
    Function TableCellGrid(data As Block, Optional style As String = "tablecell", Optional ColSpan As Integer = 1) As TableCell

        Dim tc As New TableCell(data)

        tc.ColumnSpan = ColSpan
        tc.Style = StylesDict.Styles(style)
        tc.BorderBrush = Brushes.Black
        tc.BorderThickness = New Thickness(1)

        Return tc

    End Function

End Module
