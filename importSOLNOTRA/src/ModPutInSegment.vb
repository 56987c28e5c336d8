' Builds one strain-section row per call, named SS1, SS2 and so on from the shared counter segCnt,
' then adds its attachment-point and temperature rows under that same name. GETMES splits the pole
' list, looks up each pole's distance in the pole table to get span lengths, and writes the
' resulting value onto the pending segment row. The module-level dr, pls and i3 are reused by
' every step, so the order in PutInSegment matters: GETMES must run before the row is added and
' before the helpers overwrite dr or read pls.
Imports Ini
Imports PnWModel
Module modPutInSegment
    Dim pls() As String
    Dim splens(500) As Single
    Dim Lch As Single
    Dim Rch As Single
    Dim Lpl As String
    Dim Rpl As String
    Dim i3 As Short
    Dim drs() As DataRow
    Dim dr As DataRow
    Dim strsect As String
    Friend Sub PutInSegment(Conductor As String, numConductors As Short, Tens As Object,
                            TensStr As String, Conditions As String, NumConditions As Short, polesString As String,
                            numPoles As Short, attachHtString As String)
        Try
            Dim str As String = Tens.ToString
            ' Apostrophes are stripped from the tension text before it is stored.
            str = str.Replace("'", "")

            dr = dt_segs.NewRow

            ' The counter rises on every call, even if a later step fails and no row is added.
            segCnt = segCnt + 1
            strsect = "SS" & segCnt.ToString
            dr("strainsect") = strsect
            dr("conductor") = Conductor
            dr("numconds") = numConductors
            dr("tension") = str
            dr("tensionunits") = TensStr
            dr("mestype") = -2

            ' Writes the mes value into dr and sets pls, so it has to precede both Rows.Add and
            ' AddRowToSegAttPtsTable.
            GETMES(polesString)
            dt_segs.Rows.Add(dr)
            AddRowToSegAttPtsTable(attachHtString)
            AddRowToSegTempsTable(Conditions)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub AddRowToSegTempsTable(Conditions As String)
        Try
            Dim Ts As String = Conditions
            Dim vals() As String = Ts.Split(","c)

            ' Each comma-separated condition becomes one row, e.g. "5,15" gives Temp1 at 5 and
            ' Temp2 at 15, each with the colour option of the same index; a non-numeric value
            ' throws and is reported by the catch.
            For i3 = 0 To vals.Length - 1
                dr = dt_seg_temps.NewRow
                dr("label") = "Temp" & (i3 + 1).ToString
                dr("strsection") = strsect
                dr("include") = True
                dr("temp") = CSng(vals(i3))
                dr("colour") = clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & (i3 + 1).ToString)
                dt_seg_temps.Rows.Add(dr)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub AddRowToSegAttPtsTable(attachHtString As String)
        Try
            Dim HtsString As String = attachHtString
            Dim Hts() As String = HtsString.Split(","c)
            ' One row per pole from GETMES, with heights matched by position, so the heights list
            ' needs at least as many entries as there are poles.
            For i3 = 0 To pls.Length - 1
                dr = dt_seg_attpt.NewRow
                Lpl = pls(i3)
                drs = dt_pole.Select("id='" & Lpl & "'")
                Lch = CSng(drs(0)("distance"))
                splens(i3) = Rch - Lch

                dr("id") = pls(i3)
                dr("strsection") = strsect
                dr("include") = True
                dr("chain") = Lch
                dr("attht") = CSng(Hts(i3))
                dt_seg_attpt.Rows.Add(dr)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub GETMES(ByVal polesString As String)
        Try
            pls = polesString.Split(","c)
            Array.Clear(splens, 0, splens.Length)
            ' Stops one short of the end so n poles give n-1 spans, e.g. poles at 0, 80 and 200
            ' give spans 80 and 120, with the rest of splens left at zero from the clear above.
            For i3 = 0 To pls.Length - 2
                Lpl = pls(i3)
                Rpl = pls(i3 + 1)

                drs = dt_pole.Select("id='" & Lpl & "'")
                Lch = CSng(drs(0)("distance"))

                drs = dt_pole.Select("id='" & Rpl & "'")
                Rch = CSng(drs(0)("distance"))

                splens(i3) = Rch - Lch
            Next

            dr("mes") = clspnwmodel.CalcMES_(splens)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            ' Rethrowing sends the error on to PutInSegment, whose catch reports it again, and the
            ' segment row is never added.
            Throw
        End Try
    End Sub
End Module
