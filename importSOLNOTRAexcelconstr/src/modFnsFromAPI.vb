''' <summary>
''' The model calls this importer needs, as the other ground importers make them.
''' </summary>
Friend Module modFnsFromAPI

    ''' <summary>
    ''' Minimum equivalent span of the given span lengths; zero entries add nothing.
    ''' </summary>
    Friend Function mCalcMES(SpanLens() As Single) As Single
        Return PnWModel.clspnwmodel.CalcMES_(SpanLens)
    End Function

    ''' <summary>
    ''' The saved profile circuit colour (ARGB) of temperature condition i, counted from 0.
    ''' </summary>
    Friend Function colours(i As Integer) As Integer
        Return CInt(PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & (i + 1).ToString, "0"))
    End Function
End Module

''' <summary>
''' How a strain section's MES is found, stored in its mestype column: std (-2) computes it from
''' the section's spans.
''' </summary>
Friend Enum MEStype As Short
    std = -2
End Enum
