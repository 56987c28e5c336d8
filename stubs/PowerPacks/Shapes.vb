' Stands in for the line shapes of the Visual Basic Power Packs (Microsoft.VisualBasic.PowerPacks),
' a Windows-only library that is not served here. Only the members the designers use are written.

''' <summary>
''' A control that draws the shapes it holds.
''' </summary>
Public Class ShapeContainer
    Inherits Control

    Public ReadOnly Property Shapes As New List(Of Shape)

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        For Each s In Shapes
            s.Draw(e.Graphics)
        Next
    End Sub
End Class

Public MustInherit Class Shape
    Public Property Name As String
    Friend MustOverride Sub Draw(g As Graphics)
End Class

''' <summary>
''' A straight line from (X1, Y1) to (X2, Y2) in its container's coordinates.
''' </summary>
Public Class LineShape
    Inherits Shape
    Public Property X1 As Integer
    Public Property Y1 As Integer
    Public Property X2 As Integer
    Public Property Y2 As Integer

    Friend Overrides Sub Draw(g As Graphics)
        g.DrawLine(Pens.Black, X1, Y1, X2, Y2)
    End Sub
End Class
