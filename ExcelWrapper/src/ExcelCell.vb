''' <summary>
''' One cell waiting in a WBSheet to be written: its value, whether it belongs to a header row,
''' and its horizontal alignment.
''' </summary>
Public Class ExcelCell
    ''' <summary>
    ''' Horizontal alignment of a cell. AlignLeft, AlignCenter and Centre are other names the
    ''' callers use for Left and Center.
    ''' </summary>
    Public Enum ExcelAlignment
        Left
        Center
        Right
        AlignLeft = Left
        AlignCenter = Center
        Centre = Center
    End Enum

    Friend ReadOnly Value As Object
    Friend ReadOnly IsHeader As Boolean
    Friend ReadOnly Alignment As ExcelAlignment

    Friend Sub New(ByVal value As Object, ByVal isHeader As Boolean, ByVal alignment As ExcelAlignment)
        Me.Value = value
        Me.IsHeader = isHeader
        Me.Alignment = alignment
    End Sub

    ''' <summary>
    ''' Numbers go in as numbers and True/False as booleans; anything else goes in as its text.
    ''' Nothing, DBNull and "" leave the cell blank.
    ''' </summary>
    Friend Sub WriteTo(ByVal cell As ICell)
        If Value Is Nothing OrElse IsDBNull(Value) OrElse Value.ToString = "" Then Return
        Select Case True
            Case TypeOf Value Is Boolean
                cell.SetCellValue(CBool(Value))
            Case TypeOf Value Is Single
                ' Through Decimal, so 12.3F is written as 12.3 and not 12.300000190734863.
                cell.SetCellValue(CDbl(CDec(Value)))
            Case TypeOf Value Is Double, TypeOf Value Is Decimal, TypeOf Value Is Integer, TypeOf Value Is Short,
                 TypeOf Value Is Long, TypeOf Value Is Byte
                cell.SetCellValue(CDbl(Value))
            Case Else
                cell.SetCellValue(Value.ToString)
        End Select
    End Sub
End Class
