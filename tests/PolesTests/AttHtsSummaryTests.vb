Imports AttHtsSummary

Public Class AttHtsSummaryTests
    <Fact>
    Public Sub TheSummaryListsEachPolesIncludedAttachmentPointsHighestFirstInChainageOrder()
        Dim poles As New DataTable
        poles.Columns.Add("id") : poles.Columns.Add("distance", GetType(Single))
        ' P2 is added before P1, so P1 coming first in the summary shows that rows are ordered by
        ' distance, not by the order they were added.
        poles.Rows.Add("P2", 120.5F) : poles.Rows.Add("P1", 0F)
        Dim attPts As New DataTable
        attPts.Columns.Add("id") : attPts.Columns.Add("include", GetType(Boolean))
        attPts.Columns.Add("attht", GetType(Single)) : attPts.Columns.Add("strsection")
        attPts.Rows.Add("P1", True, 9.5F, "S1") : attPts.Rows.Add("P1", True, 10.8F, "S1")
        ' P1's third point is not included, so it takes no circuit column and Circuit 3 of P1
        ' stays null.
        attPts.Rows.Add("P1", False, 7.0F, "S2") : attPts.Rows.Add("P2", True, 10.2F, "S1")
        Dim summary As New clsModelAttHts With {.dt_poles = poles, .dt_attPts = attPts}
        summary.InsertData()
        ' A second fill still leaves two rows, so calling InsertData again does not duplicate the
        ' poles.
        summary.InsertData()
        Assert.Equal(2, summary.dv.Count)
        Assert.Equal("P1", summary.dv(0)("Pole ID"))
        Assert.Equal("10.8 : S1", summary.dv(0)("Circuit 1"))
        Assert.Equal("9.5 : S1", summary.dv(0)("Circuit 2"))
        Assert.True(IsDBNull(summary.dv(0)("Circuit 3")))
        Assert.Equal("P2", summary.dv(1)("Pole ID"))
        Assert.Equal(120.5F, summary.dv(1)("Chainage"))
    End Sub
End Class
