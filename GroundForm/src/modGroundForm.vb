' Row helpers for the ground table dt_ground used by the ground grid window.
' CopyAndInsertGndDataPoint duplicates a row next to the original, and GndRowChangedEX is called
' from the window's RowChanged handler to fill in derived or missing values in the changed row
' according to ProfileCommon.gndType.
Imports ProfileFunctions.modCommonStuff

Imports clsProfileCommon
Imports Structures.modStructures
Module modGroundForm
    Friend Sub CopyAndInsertGndDataPoint(ByVal Relativ As Short, ByVal TheRow As DataRow)
        Try
            '  will copy and insert a new data point above or below based on the relativ value.
            Dim myTable As DataTable
            Dim myRowIndex As Short, cGroundtype As Short, myNewRow As DataRow
            With TheRow
                myTable = .Table
                ' The index comes from TheRow's own table but the insert goes into dt_ground, so
                ' TheRow is expected to belong to dt_ground; an index above 32767 overflows the
                ' Short cast, and the error is caught and shown.
                myRowIndex = CType(myTable.Rows.IndexOf(TheRow), Short)
                myNewRow = dt_ground.NewRow

                ' Every column value is copied, and then distance and slope are reset to 0, so the
                ' new point keeps the rest of its source's values.
                myNewRow.ItemArray = TheRow.ItemArray
                myNewRow("distance") = 0
                myNewRow("slope") = 0

                ' Example: with the source at index 3, Relativ 0 inserts at 3 and pushes the
                ' source to 4, so the copy sits before it; Relativ 1 inserts at 4, so the copy
                ' sits after it.
                dt_ground.Rows.InsertAt(myNewRow, myRowIndex + Relativ)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Friend Sub GndRowChangedEX(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)

        Try

            Dim cRow As DataRow = e.Row
            Dim myTable As DataTable = cRow.Table
            Dim myRowIndex As Short = CType(myTable.Rows.IndexOf(cRow), Short)
            Select Case clsProfileCommon.ProfileCommon.gndType
                Case 1
                    ' For type 1, easting and northing come from the XY that GetENfromChainage
                    ' returns for the row's chainage against module2.glTableEX; a null chainage
                    ' fails the Single cast and ends in the message box, and a missing level
                    ' becomes 0.
                    Dim enPoint As XY = GetENfromChainage(module2.glTableEX, CType(cRow("chainage"), Single))
                    cRow("easting") = enPoint.x
                    cRow("northing") = enPoint.Y
                    If IsDBNull(cRow("level")) Then cRow("level") = 0

                ' Type 2 rows keep the easting, northing and elevation as typed.
                Case 2

                Case 3
                    ' Types 3 and 4 both default a missing distance or slope to 0.
                    If IsDBNull(cRow("distance")) Then cRow("distance") = 0
                    If IsDBNull(cRow("slope")) Then cRow("slope") = 0

                Case 4

                    If IsDBNull(cRow("distance")) Then cRow("distance") = 0
                    If IsDBNull(cRow("slope")) Then cRow("slope") = 0
            End Select
            For Each r As DataRow In dt_ground.Rows
                Select Case clsProfileCommon.ProfileCommon.gndType
                    Case 1
                        If r("chainage").ToString.Length = 0 OrElse r("level").ToString.Length = 0 Then Exit Sub
                    Case 3, 4
                        If r("distance").ToString.Length = 0 OrElse r("slope").ToString.Length = 0 Then Exit Sub
                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Module
