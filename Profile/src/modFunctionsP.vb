' Shifts a profile's poles, ground rows and attachment chainages along the chainage axis, sets a
' segment's offset distance, and exports profile data to Excel through a Reporting object. All
' routines work on shared module-level tables such as dt_profpoles, dt_ground, dt_seg_attpt and
' dt_segments. MoveProfileRight updates pole distances before attachment points are refreshed from
' them. Each report routine builds a fresh Reporting from the same shared tables and calls one
' export method.
Imports ProfilerTables3
Imports ProfileDataCalcs
Imports ProfileReporting
Imports Structures
Imports clsProfileCommon

Module modProfileGeneral
    
    ''' <summary>
    ''' Only a positive distance moves anything, zero does nothing, and a negative value shows a
    ''' message. For example, with distRight 5 a pole at distance 12 moves to 17, and its easting
    ''' and northing are recomputed at chainage 17.
    ''' </summary>
    Friend Sub MoveProfileRight(distRight As Single)
        Try
            If distRight > 0 Then
                For Each r As DataRow In dt_profpoles.Rows
                    r.BeginEdit()
                    r.Item("distance") += distRight
                    ' The coordinates are re-read from GroundLine at the new distance, so they
                    ' stay consistent with it.
                    Dim e As XY = GroundLine.GetENfromChainage(r.Item("distance"))
                    r.Item("easting") = Math.Round(e.X, 2)
                    r.Item("northing") = Math.Round(e.Y, 2)
                    r.EndEdit()
                Next
                ' The ground table's columns depend on gndType: RTK rows carry chainage and
                ' easting, while types 3 and 4 carry distance and slope rows.
                Select Case gndType
                    Case GroundType.RTK
                        For Each r As DataRow In dt_ground.Rows
                            r.BeginEdit()
                            r.Item("chainage") += distRight
                       
                            r.Item("easting") += distRight
                            r.EndEdit()
                        Next
                        ' A chainage-0 row copying the first row's level and clearances is
                        ' appended at the end of the table, not inserted at index 0.
                        Dim rnew As DataRow = dt_ground.NewRow
                        rnew.Item("chainage") = 0
                        rnew.Item("level") = dt_ground.Rows(0).Item("level")
                        rnew.Item("clearance1") = dt_ground.Rows(0).Item("clearance1")
                        rnew.Item("clearance2") = dt_ground.Rows(0).Item("clearance2")
                        rnew.Item("easting") = 0
                        rnew.Item("northing") = 0
                        dt_ground.Rows.Add(rnew)
                        
                    ' A blank row is appended, and each row from the last down to 1 copies every
                    ' column from the row above. Row 0 then becomes a new leading run of length
                    ' distRight with zero slope. For example, A,B becomes A,B,blank, then A,A,B,
                    ' then new,A,B. At least one existing row is needed.
                    Case 3, 4
                        Dim r As DataRow = dt_ground.NewRow
                        dt_ground.Rows.Add(r)
                        For u As Int16 = dt_ground.Rows.Count - 1 To 1 Step -1
                            dt_ground.Rows(u).BeginEdit()
                            For Each c As DataColumn In dt_ground.Columns
                                dt_ground.Rows(u).Item(c.ColumnName) = dt_ground.Rows(u - 1).Item(c.ColumnName)
                            Next
                            dt_ground.Rows(u).EndEdit()
                        Next
                        With dt_ground.Rows(0)
                            .BeginEdit()
                            .Item("distance") = distRight
                            .Item("slope") = 0
                            .Item("clearance1") = dt_ground.Rows(1).Item("clearance1")
                            .Item("clearance2") = dt_ground.Rows(1).Item("clearance2")
                            .EndEdit()
                        End With
                End Select
                'also change attachment points for marker moves
                Dim drs As DataRow()
                ' Each attachment point's chain is set to its pole's new distance, matched by id.
                ' If no pole matches, drs(0) throws and the Catch reports it.
                For Each r As DataRow In dt_seg_attpt.Rows
                    drs = dt_profpoles.Select("id='" & r.Item("id") & "'")
                    r.Item("chain") = drs(0).Item("distance")

                Next
            ElseIf distRight = 0 Then
            Else
                MsgBox("Distance must be greater than zero", MsgBoxStyle.Information, "Move profile right")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Only the first segment whose strainsect equals SelectedSeg is updated, with Clearance
    ''' converted by ApiModel.Convft2m.
    ''' </summary>
    Friend Sub SetOffsetClearanceForSegment(ByVal SelectedSeg As String, Clearance As Single)
        Try
            Dim dra As DataRow() = dt_segments.Select("strainsect='" & SelectedSeg & "'")
            dra(0).Item("offsetdistance") = ApiModel.Convft2m(Clearance)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub


End Module
Module modReporting
    Friend Sub Conds2Excel()
        Dim rp As New Reporting(dt_seg_attpt, dt_profpoles, GroundLine, dt_ground, PNWCommon.Util.LicenceFileValues.Item("serial"), ProfileFunctions.modCommonStuff.ProjTitle)
        rp.Conds2Excel(dt_segments, Dt_seg_temps, CCTSegs)
    End Sub

   
    Friend Sub Poles2Excel()
        Dim rp As New Reporting(dt_seg_attpt, dt_profpoles, GroundLine, dt_ground, PNWCommon.Util.LicenceFileValues.Item("serial"), ProfileFunctions.modCommonStuff.ProjTitle)
        rp.Poles2Excel(dt_constr)

    End Sub

    Friend Sub PolesPositions2Excel()
        Dim rp As New Reporting(dt_seg_attpt, dt_profpoles, GroundLine, dt_ground, PNWCommon.Util.LicenceFileValues.Item("serial"), ProfileFunctions.modCommonStuff.ProjTitle)
        rp.PolesPositions2Excel()

    End Sub

    Friend Sub GenerateCCTdetailsExcel()
        Dim rp As New Reporting(dt_seg_attpt, dt_profpoles, GroundLine, dt_ground, PNWCommon.Util.LicenceFileValues.Item("serial"), ProfileFunctions.modCommonStuff.ProjTitle)
        Dim dt As New DataTable


        ' This call runs before the copy is taken, so the copied table reflects the state after
        ' it.
        SetPrintSpanDetails(False)

        ' The report gets its own copy, not CCTTableinReport.dt itself.
        dt = CCTTableinReport.dt.Copy

        rp.GenerateCCTdetailsExcel(dt)
    End Sub

   
End Module
