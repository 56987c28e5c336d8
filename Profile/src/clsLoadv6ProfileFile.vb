' Reads a version 6 profile file through an ini reader and fills the shared segment, segment
' temperature and attachment point tables. LoadV6segs is the entry point and runs three steps in
' order. First it builds a 28-column string table. Then it splits each circuit entry into that
' table, shifting heights by an offset. Last, it turns each strain section into a segment row,
' looking up its attachment heights in the circuit table. Profile poles inside a section's
' chainage range that the file does not attach get placeholder rows, and conductors missing from
' the database can be copied into it from the file.
Option Compare Text

Public Class clsLoadv6ProfileFile
    ''' <summary>
    ''' Holds one row per circuit entry in columns col0 to col27. The section lookups read col14 as
    ''' the strain section, col1 and col3 as pole ids, and col2 and col4 as their heights.
    ''' </summary>
    Dim dtCCTs As New DataTable
    Dim dc As DataColumn
    ''' <summary>
    ''' Number of semicolon-separated fields each circuit entry must supply; an entry with fewer
    ''' raises an index error while its row is filled.
    ''' </summary>
    Const CCTcnt As Int16 = 28
    Dim opini As iniReader.Inireader
    ''' <summary>
    ''' When set, each section's tension is read from its table key and labelled Table instead of
    ''' %CBL.
    ''' </summary>
    Dim usetable As Boolean
    ''' <summary>
    ''' The reader is kept in a field because the helper methods read from it. lConstr holds
    ''' id$section$construction entries that are matched against each attachment point. An exception
    ''' ends the load with a message, and rows already added stay in place.
    ''' </summary>
    Friend Sub LoadV6segs(ByVal opini0 As iniReader.Inireader, ByVal lConstr As List(Of String))
        Try
            opini = opini0
            usetable = PnWModel.clspnwmodel.GetPnWOpt("profiler", "usetable", False)

            MakeTempDTforCCTs()

            LoadCCTsIntoDT()


            ProcessSegments(lConstr)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Adds columns col0 to col27 with the default string type, so heights are stored as text and
    ''' converted back when the offsets are subtracted.
    ''' </summary>
    Private Sub MakeTempDTforCCTs()
        Try
            For cnt As Int16 = 0 To CCTcnt - 1
                dc = New DataColumn
                dc.AllowDBNull = True
                dc.ColumnName = "col" & cnt
                dtCCTs.Columns.Add(dc)
            Next

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub LoadCCTsIntoDT()
        Try
            Dim cctstr As String
            ' The circuit count comes from [general] ccts, and the entries are keyed 1 to that
            ' count in [ccts]. A missing or short entry throws into the outer handler, which stops
            ' loading the remaining entries.
            Dim cctcount As Integer = opini.ReadInteger("general", "ccts")
            For cntccts As Integer = 1 To cctcount
                cctstr = opini.ReadString("ccts", cntccts.ToString)
                Dim cols() As String = cctstr.Split(";")
                Dim ndr As DataRow
                ndr = dtCCTs.NewRow
                For nc As Int16 = 0 To CCTcnt - 1
                    ndr("col" & nc) = cols(nc).Trim
                Next
                'have to process x,y,z here
                'cefa=x:536441.670,z:4892.580 to cefb=x:536383.860,z:4845.960
                If IsDBNull(ndr(27)) = False Then
                    If ndr(27).ToString.Length > 0 Then
                        Try
                            Dim s As String = ndr(27)
                            Dim s3() As String = s.Split(",")
                            Dim s4() As String = s3(0).Split(":")
                            ndr(2) = Math.Round(ndr(2) - Convert.ToSingle(s4(1)), 3)
                            s4 = s3(1).Split(":")
                            ndr(4) = Math.Round(ndr(4) - Convert.ToSingle(s4(1)), 4)
                        Catch ex As Exception
                            ' A bad offset is reported, and the row is still added with whatever
                            ' subtraction had completed before the failure.
                            MsgBox("An error occurred loading circuit " & ndr(0) & " segment " & ndr(14) & vbNewLine & ex.Message, MsgBoxStyle.Information, "Load v6 file")
                        End Try
                    End If
                End If
                dtCCTs.Rows.Add(ndr)
            Next

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ProcessSegments(ByVal lConstr As List(Of String))
        Try
            'on a segment basis, get variables: stringsearch
            Dim nstrsects As Int16 = opini.ReadInteger("general", "ss")
            ' Each strain section occupies 24 consecutive numeric keys in [ss], so i is the first
            ' key of a block: 1, 25, 49 and so on. The offsets below pick fields inside the block;
            ' for example, the second section's name is key 30.
            Dim iend As Int16 = nstrsects * 24
            Dim ss As String
            Dim sttemp As String
            Dim arrsAP(1000) As String
            Dim arrsATT(1000) As String
            Dim cnt As Short
            For i As Int16 = 1 To iend Step 24
                Try

                    ss = opini.ReadString("ss", i + 5, "")

                    sttemp = opini.ReadString("ss", i + 7, "")
                    ' Field +7 is the %CBL tension, and sections whose value is zero or less are
                    ' skipped. A non-numeric value throws and is reported by the per-section
                    ' handler.
                    If CDbl(sttemp) > 0 Then
                        Dim ndr As DataRow = dt_segments.NewRow()

                        sttemp = opini.ReadString("ss", i + 1, "")
                        arrsAP = sttemp.Split(",")
                        ReDim arrsATT(arrsAP.Length - 1)

                        ndr("StrainSect") = ss

                        sttemp = opini.ReadString("ss", i + 6, "")
                        ndr("Conductor") = sttemp

                        'add the temperature
                        '(msg)temperature labels,colour (for CCT)
                        sttemp = opini.ReadString("ss", i + 10, "")
                        ' Temperatures come as flat label,temperature,colour triples. Each colour
                        ' number is replaced by the text RGBString makes of it, which is then
                        ' split on semicolons into three integer components.
                        Dim arrtemps() As String = sttemp.Split(",")
                        ' With 4 entries, 4/3 rounds to 1 and the spare entry is ignored. With 5
                        ' entries, 5/3 rounds to 2, the second triple has no colour, and the
                        ' section fails with an index error.
                        Dim ntemps As Int16 = Math.Round(arrtemps.Length / 3)
                        For x As Int16 = 1 To ntemps
                            Dim colv As Long = arrtemps((x - 1) * 3 + 2)
                            Dim st As String = RGBString(colv)
                            arrtemps((x - 1) * 3 + 2) = st
                        Next
                        Dim nrows As Int16 = Math.Round(arrtemps.Length / 3)
                        For x As Int16 = 1 To nrows

                            Dim drtemp As DataRow = Dt_seg_temps.NewRow()
                            drtemp("strsection") = ndr("StrainSect")
                            drtemp("temp") = arrtemps((x - 1) * 3 + 1)
                            drtemp("label") = arrtemps((x - 1) * 3)
                            Dim acol() As String = arrtemps((x - 1) * 3 + 2).Split(";")
                            Dim c As Color = Color.FromArgb(CInt(acol(0)), CInt(acol(1)), CInt(acol(2)))
                            drtemp("colour") = c.ToArgb
                            drtemp("include") = True
                            Dt_seg_temps.Rows.Add(drtemp)
                        Next

                        ' Sections with fewer than four conditions are topped up from the four
                        ' default temperatures in the options. A default is skipped when its
                        ' temperature already exists in the section, and adding stops once the
                        ' shortfall is filled. For example, two triples give a shortfall of 2; if
                        ' default 1 matches an existing temperature, defaults 2 and 3 are added
                        ' with include False.
                        If (arrtemps.Length / 3) < 4 Then
                            Dim nmissing As Int16 = 4 - (arrtemps.Length / 3)
                            For x As Int16 = 1 To 4
                                Dim tt As Single = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "temp" & x.ToString, "0")
                                Dim booexists As Boolean = False
                                Dim exdrs() As DataRow = Dt_seg_temps.Select("strsection='" & ndr("StrainSect").ToString.Replace("'", "''") & "'")
                                For Each dr As DataRow In exdrs
                                    If dr("temp") = tt Then
                                        booexists = True
                                        Exit For
                                    End If
                                Next
                                If booexists = False Then
                                    Dim label As String = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "condition" & x.ToString, "")
                                    Dim col As Integer = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & x.ToString, "0")
                                    Dim drtemp As DataRow = Dt_seg_temps.NewRow()
                                    drtemp("temp") = tt
                                    drtemp("colour") = col
                                    drtemp("label") = label
                                    drtemp("include") = False
                                    drtemp("strsection") = ndr("StrainSect")
                                    Dt_seg_temps.Rows.Add(drtemp)

                                    nmissing -= 1
                                    If nmissing <= 0 Then
                                        Exit For
                                    End If
                                End If

                            Next
                        End If

                        'include LASs = number of conditions (4 last ones blank)
                        sttemp = opini.ReadString("ss", i + 20, "")
                        ndr("numconds") = sttemp

                        ' Under usetable the tension is read from key +9; otherwise it is key +7,
                        ' the same value that decided whether the section was loaded.
                        If usetable = True Then
                            sttemp = opini.ReadString("ss", i + 9, "")
                            ndr("tensionunits") = "Table"
                        Else
                            sttemp = opini.ReadString("ss", i + 7, "")
                            ndr("tensionunits") = "%CBL"
                        End If
                        ndr("Tension") = sttemp

                        sttemp = opini.ReadString("ss", i + 3)
                        ' Field +3 chooses the height source: 0 gives -1, 1 copies field +4, and 2
                        ' gives -2. Any other value leaves mestype unset.
                        Select Case sttemp
                            Case Is = 0 'blank height variable
                                ndr("mestype") = -1
                            Case Is = 1 'direct cad entry
                                ndr("mestype") = opini.ReadString("ss", i + 4)
                            Case Is = 2 'called rule N data
                                ndr("mestype") = -2
                        End Select

                        'look up each attach height.
                        Dim cntATT As Int16 = 0

                        For Each Att As String In arrsAP

                            ' Finds the circuit row in this section that has the attachment id at
                            ' either end. If no row matches, dra(0) throws and the section fails.
                            Dim dra() As DataRow = dtCCTs.Select("col14='" & ndr("StrainSect").ToString.Replace("'", "''") & "' and (col1='" & Att.Replace("'", "''") & "' or col3='" & Att.Replace("'", "''") & "')")

                            ' Under Option Compare Text this comparison ignores case, so the col2
                            ' height is taken whenever the id matches the col1 end.
                            If dra(0).Item("col1") = Att Then
                                arrsATT(cntATT) = dra(0).Item("col2")
                            Else
                                arrsATT(cntATT) = dra(0).Item("col4")
                            End If
                            cntATT += 1
                        Next
                        Dim pCnt As Int16 = cntATT - 1
                        For cnt = 0 To pCnt


                            Dim drPole As DataRow = dt_seg_attpt.NewRow()
                            drPole("id") = arrsAP(cnt)
                            drPole("attht") = arrsATT(cnt)
                            drPole("include") = True
                            drPole("strsection") = ndr("StrainSect")
                            drPole("chain") = GetPoleCh(arrsAP(cnt))

                            For Each com As String In lConstr
                                ' The entry must start with id$section$ (ordinal, case-sensitive),
                                ' so an entry whose id merely ends with this id does not
                                ' match. The first match wins, and field 2 is the
                                ' construction.
                                If com.StartsWith(drPole("id") & "$" & drPole("strsection") & "$", StringComparison.Ordinal) Then
                                    Dim arrsplit() As String = com.Split("$")
                                    drPole("constr") = arrsplit(2)
                                    drPole("useconstr") = True
                                    ndr("useConstr") = True
                                    Exit For
                                End If

                            Next
                            dt_seg_attpt.Rows.Add(drPole)

                        Next

                        dt_segments.Rows.Add(ndr)


                        ' Sorting this section's points by chain gives the first and last ids, and
                        ' their chainages bound the profile poles considered next. Invariant
                        ' culture keeps the decimal point valid in the filter text.
                        Dim arrP() As DataRow = dt_seg_attpt.Select("strsection='" & ndr("strainsect").ToString.Replace("'", "''") & "'", "chain")

                        Dim strfrom As String = arrP(0).Item("id")
                        Dim strto As String = arrP(arrP.Length - 1).Item("id")

                        Dim arrpole() As DataRow = dt_profpoles.Select("distance>=" & GetPoleCh(strfrom).ToString(System.Globalization.CultureInfo.InvariantCulture) & " and distance<=" & GetPoleCh(strto).ToString(System.Globalization.CultureInfo.InvariantCulture), "distance")
                        For Each dr As DataRow In arrpole

                            Dim id As String = dr("id")
                            Dim arrATT() As DataRow = dt_seg_attpt.Select("id='" & id.Replace("'", "''") & "' AND strsection='" & ndr("strainsect").ToString.Replace("'", "''") & "'")

                            ' Poles in that range that the file does not attach get a placeholder
                            ' with height 10 and include False, so each pole between the section
                            ' ends has a row for the section.
                            If arrATT.Length > 0 Then

                            Else

                                Dim drPole As DataRow = dt_seg_attpt.NewRow()
                                drPole("id") = id
                                drPole("attht") = 10
                                drPole("include") = False
                                drPole("strsection") = ndr("StrainSect")
                                drPole("chain") = GetPoleCh(id)
                                dt_seg_attpt.Rows.Add(drPole)

                            End If
                        Next

                        ' If the user agrees, conductor data is read from [cond], where each
                        ' conductor fills 18 keys with its name first. The fields of the matching
                        ' block are collected, keyed by position, and passed to the database.
                        If PnWModel.clspnwmodel.CondDB.Contains(ndr("Conductor")) = False Then
                            Select Case MsgBox("Conductor " & ndr("conductor") & " is not in your database." & vbNewLine _
                                     & "Do you want to save it to the database?",
                                     MsgBoxStyle.YesNo,
                                     "Conductor")
                                Case MsgBoxResult.Yes
                                    'read conductor data and add to database


                                    Dim Nconds As Int16 = opini.ReadInteger("general", "cond", 0)
                                    Dim condstr() As String = New String(18) {}
                                    Dim colCond As New Collection
                                    For cnt = 1 To Nconds
                                        sttemp = opini.ReadString("cond", (cnt - 1) * 18 + 1)
                                        If sttemp = ndr("conductor") Then
                                            For x As Int16 = 1 To 18
                                                condstr(x) = opini.ReadString("cond", (cnt - 1) * 18 + x)
                                                colCond.Add(condstr(x), x)
                                            Next
                                            modProfile.ApiModel.AddConductorsToDB({colCond})
                                        End If
                                    Next


                                Case MsgBoxResult.No

                            End Select
                        End If

                    Else
                        'zero tension, do nothing
                    End If

                Catch ex As Exception
                    ' An error in one section is reported with its name, and loading continues
                    ' with the next block.
                    MsgBox("Error loading segment " & ss & vbNewLine & ex.Message, MsgBoxStyle.Information, "Open v6 file")
                End Try

            Next

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


End Class
