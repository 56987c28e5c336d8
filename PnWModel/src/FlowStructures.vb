Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Media

Public Module FlowStructures
    Public Function Run(text As String, Optional style As String = "default") As Run
        'create a run
        ' probably doesn't even need to be a function
        Return New Run(text) With {.Style = StylesDict.Styles(style)}
    End Function
    Public Function UIContainer(child As UIElement) As InlineUIContainer
        'create a uicontainer holding the child
        Return New InlineUIContainer With {.Child = child}
    End Function
    Public Function P(data As Inline, Optional style As String = "default") As Paragraph
        'create a paragraph with a run. 
        ' probably doesn't even need to be a function
        Return New Paragraph(data) With {.Style = StylesDict.Styles(style)}
    End Function

    Public Function P(data As String, Optional style As String = "default") As Paragraph
        'create a paragraph with a run.
        ' probably doesn't even need to be a function
        Return New Paragraph(Run(data, style))
    End Function


    Public Function TableCell(data As Block, Optional style As String = "tablecell", Optional ColSpan As Integer = 1) As TableCell
        'create a tablecell with a data, default style, colspan 1
        Return New TableCell(data) With {.ColumnSpan = ColSpan, .Style = StylesDict.Styles(style)}
    End Function

    Public Function TableCellGrid(data As Block, Optional style As String = "tablecell", Optional ColSpan As Integer = 1) As TableCell
        'create a tablecell with a data, default style, colspan 1
        Return New TableCell(data) With {.ColumnSpan = ColSpan, .Style = StylesDict.Styles(style), .BorderBrush = Brushes.Black, .BorderThickness = New Thickness(1)}
    End Function
    Public Class Table
        Inherits System.Windows.Documents.Table

        Public Overloads Sub Add(row As TableRow)
            'add a row
            RowGroups(0).Rows.Add(row)
        End Sub

        Public Overloads Sub Add(cells As String())
            'add row of cells all default
            Dim thisRow As New TableRow
            For n As Integer = 0 To cells.Length - 1
                thisRow.Cells.Add(TableCell(P(cells(n)), , 1))
            Next
            Add(thisRow)
        End Sub

        Public Overloads Sub Add(cells As List(Of String))
            'add row of cells all default
            Dim thisRow As New TableRow
            For Each data In cells
                thisRow.Cells.Add(TableCell(P(data), , 1))
            Next
            Add(thisRow)
        End Sub


        Public Overloads Sub Add(cells As String(), style As String)
            'add row of cells all default
            Dim thisRow As New TableRow
            For n As Integer = 0 To cells.Length - 1
                thisRow.Cells.Add(TableCell(P(cells(n)), style, 1))
            Next
            Add(thisRow)
        End Sub
        Overloads Sub AddGrid(cells As String(), Optional sStyle As String = "tablecell")
            'add row of cells all default
            Dim thisRow As New TableRow
            For n As Integer = 0 To cells.Length - 1
                thisRow.Cells.Add(TableCellGrid(P(cells(n), sStyle), , 1))
            Next
            Add(thisRow)
        End Sub

        Overloads Sub AddHeading(data As String)
            'add a heading row spanning all columns
            Dim s As String
            Dim thisRow As New TableRow
            If RowGroups(0).Rows.Count = 0 Then
                'first row, make this "first heading"
                s = "tableheadingfirst"
            Else
                s = "tableheading"
            End If

            thisRow.Cells.Add(TableCell(P(data), s, Columns.Count))
            Add(thisRow)
        End Sub

        Public Sub New(cols As Integer)
            'create empty table with cols columns

            For n As Integer = 0 To cols - 1
                Columns.Add(New TableColumn)
                Columns(n).Width = GridLength.Auto
            Next

            RowGroups.Add(New TableRowGroup)
        End Sub


        Public Sub New(cols() As Integer)
            'create empty table with relative widths as indicated by cols array
            For n As Integer = 0 To cols.Length - 1
                Columns.Add(New TableColumn)
                Columns(n).Width = New GridLength(cols(n), GridUnitType.Star)
            Next
            RowGroups.Add(New TableRowGroup)

        End Sub
        Public Sub New(cols() As GridLength)
            'create empty table with relative widths as indicated by cols array
            For n As Integer = 0 To cols.Length - 1
                Columns.Add(New TableColumn)
                Columns(n).Width = cols(n)
            Next
            RowGroups.Add(New TableRowGroup)

        End Sub
    End Class
End Module
