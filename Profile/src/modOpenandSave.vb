Option Compare Text

Imports Profile.clsProfileCommon
Imports Profile.Common_Variables
Imports Profile.ProfileFunctions 'procedures are here

Imports Profile.Structures.modStructures
Imports Profile.PnW

''' <summary>
''' Option Compare Text makes every string comparison in this module ignore letter case, so
''' "Profile", "NONE" or "YES" also match.
''' </summary>
Public Module modOpenandSave

#Region "V6 files"
    ''' <summary>
    ''' GetCondFromv6 catches and reports its own errors, so a failure inside it still lets this
    ''' return True. LoadV6Gnd and LoadV6Poles report and pass theirs on, so this returns False.
    ''' </summary>
    Friend Function v6FileLoaded(sfile As String) As Boolean
        Try
            Dim im_open As New iniReader.Inireader(sfile)


            Dim ft As String = im_open.ReadString("general", "type")
            If ft <> "profile" Then
                MsgBox("That is not a profile file", vbInformation, "Profile")
                Return False
            End If

            ' Clearing comes only after the type check, so a file of another type leaves the open
            ' project untouched.
            Call ds_Prof.Clear()


            Call ProfileFunctions.modOpenandSave.Getv6CustomPoles(im_open)

            Call LoadV6Gnd(im_open)

            Dim lPoleSegs As New List(Of String)
            lPoleSegs = LoadV6Poles(im_open)

            Call GetCondFromv6(im_open)

            '        'load the cross arms plus sww data
            Dim lv6seg As New clsLoadv6ProfileFile
            ' This takes the pole and segment list from LoadV6Poles, so poles must be loaded
            ' first.
            lv6seg.LoadV6segs(im_open, lPoleSegs)
            Return True

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each [ground] key from 1 to the count holds at least nine comma-separated fields, and fields
    ''' 4, 5 and 8 are read for every subtype. A shorter line throws and stops the load, keeping the
    ''' rows already added.
    ''' </summary>
    Private Sub LoadV6Gnd(opini As iniReader.Inireader)
        Dim sarray As String
        Dim tg As String() 'temporary holdings for the ground data
        Dim drg As DataRow
        Dim chainage As Single = 0
        Dim subtype As Short

        Try
            Dim numGndPts = CShort(opini.ReadInteger("general", "ground"))
            subtype = CShort(opini.ReadInteger("general", "proftype"))

            chainage = 0 : Dim Level As Single = 0

            For i As Short = 1 To numGndPts
                sarray = opini.ReadString("ground", i)
                tg = sarray.Split(",")
                drg = dt_ground.NewRow()
                drg("distance") = tg(0)
                drg("slope") = tg(1)


                ' proftype fixes how positions are found. Any other value leaves chainage, level,
                ' easting and northing unset and gndType unchanged.
                Select Case subtype
                    Case 0 '<---profile
                        ' Profile points store a slope distance and an angle in degrees, and each
                        ' step is rounded to 0.01 before it is added. Example: 10 at 30 degrees
                        ' adds 8.66 to chainage and 5 to level.
                        chainage += Math.Round(drg("distance") * Cosd(drg("slope")), 2)
                        drg("chainage") = chainage
                        Level += Math.Round(drg("distance") * Sind(drg("slope")), 2)
                        drg("level") = Level

                        drg("easting") = chainage
                        drg("northing") = 0
                        clsProfileCommon.ProfileCommon.gndType = 3
                    Case 1 '<---benchmarks
                        ' Benchmark points store a horizontal distance, added to chainage
                        ' unrounded, and level adds distance times tan(slope). Example: 10 at 45
                        ' degrees adds 10 to level.
                        chainage += CDbl(tg(0))
                        drg("chainage") = chainage

                        drg("easting") = chainage
                        drg("northing") = 0
                        Level += Math.Round(drg("distance") * Tand(drg("slope")), 2)
                        drg("level") = Level

                        clsProfileCommon.ProfileCommon.gndType = 4
                    Case 2 '<---section
                        ' Section points carry absolute chainage, level, easting and northing in
                        ' fields 2, 3, 6 and 7.
                        drg("chainage") = tg(2)
                        drg("level") = tg(3)
                        drg("easting") = tg(6)

                        drg("northing") = tg(7)
                        clsProfileCommon.ProfileCommon.gndType = 1
                End Select
                drg("clearance1") = tg(4)
                drg("clearance2") = tg(5)
                drg("comment") = tg(8)

                dt_ground.Rows.Add(drg)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the stored poles from the dw format file into the pole records table
    ''' </summary>
    ''' <param name="opini"></param>
    ''' <remarks></remarks>
    Private Function LoadV6Poles(opini As iniReader.Inireader) As List(Of String)
        Dim lPoleSegs As New List(Of String)
        Dim thispole As String
        Dim r_pole As DataRow
        Dim tpole As String
        Dim dpos As Single
        Dim encumber As Boolean = False
        Dim n As Short = 0
        Dim thisc As aConstr
        Dim drc As DataRow
        Dim nccts, i As Short
        Dim scct, cctarr() As String
        Dim attarr() As String
        Dim afrom As String

        Try
            Dim npoles = CShort(opini.ReadInteger("general", "poles"))
            nccts = CShort(opini.ReadInteger("general", "ccts"))
            ' Each pole takes 22 consecutive keys in [poles], so pole 3 starts at key 45. Only
            ' offsets 0-7, 11, 13-15 and 21 are read.
            For idp As Short = 1 To npoles * 22 Step 22
                'load the pole values into the datatable
                r_pole = dt_profpoles.NewRow()
                thispole = opini.ReadString("poles", idp, "")
                r_pole("ID") = thispole

                afrom = thispole

                tpole = opini.ReadString("poles", idp + 1, "")
                dpos = CSng(tpole)
                r_pole("Distance") = tpole
                tpole = opini.ReadString("poles", idp + 2, "")
                r_pole("HeightAG") = tpole
                tpole = opini.ReadString("poles", idp + 3, "")
                r_pole("Length") = tpole
                tpole = opini.ReadString("poles", idp + 4, "")
                r_pole("Sunk") = tpole
                tpole = opini.ReadString("poles", idp + 5, "")
                Dim peast As Single = CSng(tpole)
                ' An easting of 0 with a positive distance falls back to the distance, matching
                ' ground types 0 and 1, where easting equals chainage.
                If peast = 0 And dpos > 0 Then peast = dpos
                r_pole("Easting") = peast

                tpole = opini.ReadString("poles", idp + 6, "")
                If tpole.Length = 0 Then tpole = "0"

                r_pole("Northing") = tpole '  as a string so that the pole northing may also be an offset into a text file
                r_pole("stayed") = False
                tpole = opini.ReadString("poles", idp + 7, "")
                If tpole = "none" Then
                    tpole = ""
                End If
                r_pole("structure") = tpole

                tpole = opini.ReadString("poles", idp + 11, "")
                If tpole.Trim.Length = 0 Then tpole = "0"
                If tpole = "0" Then encumber = True
                r_pole("diam") = tpole

                tpole = opini.ReadString("poles", idp + 21, "")
                ' Blank or 0 means no stored colour, and the default then depends on the profiler
                ' background option.
                If tpole.Length = 0 Or tpole = "0" Then
                    If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
                        r_pole("colour") = Color.FromArgb(0, 196, 255).ToArgb
                    Else
                        r_pole("colour") = Color.FromArgb(0, 0, 204).ToArgb
                    End If
                Else
                    Dim sc As String = RGBString(CLng(tpole))
                    Dim xx As String() = sc.Split(";")

                    ' The first part, the low byte, becomes red, so a stored 255 loads as pure
                    ' red. A negative stored value makes FromArgb throw, which ends the pole load.
                    Dim c As Color = Color.FromArgb(xx(0), xx(1), xx(2))
                    r_pole("colour") = c.ToArgb
                End If

                dt_profpoles.Rows.Add(r_pole)

                'Cross arms - only because they don't get attached with 'unique' until they are
                'drawn in prepare for draw in accessPoles
                '
                'I like this - I wrote loadv6ccts to set unique in the cctarr(27) position
                'but when I read dists from file I do not need that element so I replace
                'with a ref the the construction plan at that point in the circuit.
                'This allows me to reload the construction without having to stress about getting the
                'direction right when reloading - no need to check whether it is unique or not!
                'Yes, it is okay to load the construction. Loading it again just gets the same file
                'No, to FromPlan and toPlan are both required because the numbers are unique to a segment
                'so if I selected cctarr(27) for loading, then it is not unique.
                'Yes
                '
                '
                '   When I load a construction to a pole getting the attachment height to be
                '   exactly in the centre of the pole is 'unreliable' (because I have abandoned
                '   searching for the right depth). Therefore, do not compare the attachment 
                '   height coordinate throughout the code. This comparison will now be handled in
                '   accesspole.getcctht. Also do not load the construction until after the circuit
                '   positions have been read from the circuit arrays.

                tpole = opini.ReadString("poles", idp + 13, "")
                dpos = CSng(tpole)
                If dpos > 0 Then

                    tpole = opini.ReadString("poles", idp + 14, "")
                    Dim sConstructions As String() = tpole.Split(",")
                    tpole = opini.ReadString("poles", idp + 15, "")
                    Dim sAttht As String() = tpole.Split(",")


                    ' The two lists pair by position. Fewer heights than constructions raises an
                    ' error that ends the pole load.
                    For j As Short = 0 To sConstructions.Length - 1
                        If PnWModel.clspnwmodel.ConstrDB.Contains(sConstructions(j)) Then
                            ' n runs across all poles and counts only known codes, so each unique
                            ' number and descr suffix is used once per file. The third such
                            ' construction is described as its code followed by " (3)".
                            n += 1

                            drc = dt_constr.NewRow
                            drc("unique") = n 'not required before drawing
                            drc("code") = sConstructions(j)
                            drc("attht") = sAttht(j)
                            drc("pole") = afrom
                            drc("label") = ""
                            drc("descr") = sConstructions(j) & " (" & n.ToString & ")"

                            thisc = CType(PnWModel.clspnwmodel.ConstrDB.Item(sConstructions(j)), aConstr)
                            drc("voltage") = thisc.nomVoltLL
                            drc("attachht") = thisc.attachHt
                            drc("attachoutreach") = thisc.attachOutreach

                            '27=constr ref
                            For i = 1 To nccts
                                scct = opini.ReadString("ccts", i, "")
                                If scct.Length > 0 Then
                                    cctarr = scct.Split(";")
                                    ' Field 27 holds two comma-separated references, the first for
                                    ' the from pole and the second for the to pole, each written
                                    ' as code:offset. A circuit line with fewer than 28 fields
                                    ' throws, which ends the pole load.
                                    If cctarr(27).Length > 0 Then
                                        attarr = cctarr(27).Split(",")
                                        ' Because of the ElseIf, a circuit whose from and to pole
                                        ' are both this pole is tested only at its from end.
                                        If cctarr(1) = afrom Then
                                            Dim bz() As String = attarr(0).Split(":")
                                            If bz(0) = drc("code") Then 'this includes the ref no as well as the construction
                                                ' This matches when the circuit height at this pole,
                                                ' less the offset after the colon, equals this
                                                ' construction's attachment height to within 0.001.
                                                ' Example: a height of 12.5, an offset of 0.3 and an
                                                ' attht of 12.2 match.
                                                If Math.Abs(CSng(cctarr(2)) - CSng(bz(1)) - drc("attht")) < 0.001 Then
                                                    ' A construction matched by several circuits keeps
                                                    ' the segment of the last match but adds one list
                                                    ' entry per match.
                                                    drc("segment") = cctarr(14)
                                                    lPoleSegs.Add(afrom & "$" & cctarr(14) & "$" & drc("descr"))
                                                End If
                                            End If

                                        ElseIf cctarr(3) = afrom Then
                                            Dim bz() As String = attarr(1).Split(":")
                                            If bz(0) = drc("code") Then 'this includes the ref no as well as the construction
                                                If Math.Abs(CSng(cctarr(4)) - CSng(bz(1)) - drc("attht")) < 0.001 Then
                                                    drc("segment") = cctarr(14)
                                                    lPoleSegs.Add(afrom & "$" & cctarr(14) & "$" & drc("descr"))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            dt_constr.Rows.Add(drc)
                        Else
                            ' An unknown code gets only this message; no row or list entry is made
                            ' for it.
                            MsgBox("Construction " & sConstructions(j) & " is not in the version 7 database." & vbCrLf & "This may cause an error.",
                                   vbInformation, "Open version 6 file")
                        End If
                    Next
                End If

            Next
            ' Repeats are dropped while first-seen order is kept. Each descr carries its own
            ' number, so repeats come only from one construction matching several circuits in the
            ' same segment.
            Dim lu As New List(Of String)
            For Each ss As String In lPoleSegs
                If Not lu.Contains(ss) Then lu.Add(ss)
            Next

            Return lu

        Catch ex As Exception
            ' After this message the error is passed on to the caller.
            ' Poles and constructions added so far stay in their tables.
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' A packed colour is split into its low, middle and third bytes, in that order, joined by
    ''' semicolons. Bits above the third byte are ignored. Example: 255 gives "255;0;0" and 65280
    ''' gives "0;255;0". A negative value gives a negative first part.
    ''' </summary>
    Friend Function RGBString(ByVal lColor As Long) As String
        Dim sB As Long = lColor Mod 256
        Dim sG As Long = ((lColor And 65280) / 256) Mod 256
        Dim sR As Long = (lColor And 16711680) / 65536
        Dim xx As String() = {CStr(sB), CStr(sG), CStr(sR)}

        Return Join(xx, ";")

    End Function

    ''' <summary>
    ''' Each conductor takes 18 keys in [cond] starting at (i - 1) * 18 + 1, so conductor 2 has its
    ''' code at key 19, its name at key 20 and its mass at key 26.
    ''' </summary>
    Private Sub GetCondFromv6(ByVal openini As iniReader.Inireader)
        Dim acond As String

        Try
            ' A missing count reads as "0", so no conductor is added.
            Dim ncond As Short = openini.ReadString("general", "cond", "0")
            If ncond > 0 Then

                For i As Short = 1 To ncond
                    acond = openini.ReadString("cond", ((i - 1) * 18 + 1).ToString, "")

                    'get the conductor data from the inifile towards the bottom of the file
                    If Not PnWModel.clspnwmodel.CondDB_orig.Contains(acond) Then

                        MsgBox("Adding conductor " & acond & " for use in" & vbCrLf & "this instance of Poles 'n' Wires", MsgBoxStyle.Information, "Open profile project")

                        Dim acParam = New CondParameters
                        With acParam
                            .CSA = ApiModel.Convin22mm2(CSng(openini.ReadString("cond", ((i - 1) * 18 + 11).ToString, ""))) 'area
                            .ExpCoeff = ApiModel.ConvperF2perC(CSng(openini.ReadString("cond", ((i - 1) * 18 + 12).ToString, "")))
                            .ModElast = ApiModel.Convpsi2pa(CSng(openini.ReadString("cond", ((i - 1) * 18 + 10).ToString, "")))
                            .Mass = ApiModel.Convlbsp10002kgpm(CSng(openini.ReadString("cond", ((i - 1) * 18 + 8).ToString, "")))
                            .InitMass = .Mass
                            .Diam = ApiModel.Convin2mm(CSng(openini.ReadString("cond", ((i - 1) * 18 + 9).ToString, "")))
                            .InitDiam = .Diam
                            .CBL = ApiModel.Convlbs2kN(CSng(openini.ReadString("cond", ((i - 1) * 18 + 13).ToString, "")))
                            .Code = acond
                            .Name1 = openini.ReadString("cond", ((i - 1) * 18 + 2).ToString, "")
                            .Drag = 1
                            If Not IsDBNull(openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "")) Then
                                ' An empty value at key 18 gives a Staywire of False; otherwise
                                ' the stored text is assigned.
                                If openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "").ToString.Length > 0 Then

                                    .Staywire = openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "") 'might be empty
                                Else
                                    .Staywire = False
                                End If
                            Else
                                .Staywire = False
                            End If
                        End With

                        PnWModel.clspnwmodel.CondDB.Add(acParam, acond)

                        acParam = New CondParameters

                        With acParam
                            .CSA = openini.ReadString("cond", ((i - 1) * 18 + 11).ToString, "")
                            .ExpCoeff = openini.ReadString("cond", ((i - 1) * 18 + 12).ToString, "")
                            .ModElast = openini.ReadString("cond", ((i - 1) * 18 + 10).ToString, "")
                            .Mass = openini.ReadString("cond", ((i - 1) * 18 + 8).ToString, "")
                            .InitMass = .Mass
                            .Diam = openini.ReadString("cond", ((i - 1) * 18 + 9).ToString, "")
                            .InitDiam = .Diam
                            .CBL = openini.ReadString("cond", ((i - 1) * 18 + 13).ToString, "")
                            .Code = openini.ReadString("cond", ((i - 1) * 18 + 1).ToString, "")
                            .Name1 = openini.ReadString("cond", ((i - 1) * 18 + 2).ToString, "")
                            .Drag = 1
                            If Not IsDBNull(openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "")) Then
                                If openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "").ToString.Length > 0 Then

                                    .Staywire = openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "") 'might be empty
                                Else
                                    .Staywire = False
                                End If
                            Else
                                .Staywire = False
                            End If
                        End With

                        PnWModel.clspnwmodel.CondDB_orig.Add(acParam, acond)
                    End If

                Next

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Load Cond")
        End Try

    End Sub

    ''' <summary>
    ''' Load version 6 constructions with the new construction format
    ''' </summary>
    ''' <param name="opini"></param>
    ''' <remarks>
    '''CODE
    '''DESCR (used)
    '''VOLTAGE (used)
    '''X-SECTIONAL AREA - moved to catalogue
    '''CONDUCTOR DIAMETER - moved to catalogue
    '''OD (used)
    '''CBL - moved to catalogue
    '''MODULUS OF ELASTICITY - moved to catalogue
    '''UNIT MASS - moved to catalogue
    '''COEFF OF EXPANSION - moved to catalogue
    '''FILENAME (version 6 compatibility only) - moved to catalogue
    '''ATTACHMENT HT (used)
    '''ULS EXT LOADS (used)
    '''WEIGHT (used)
    '''GSL (used)
    '''ULS CAPACITY (used)
    '''DEMANDS
    '''SUPL LOADS (used)
    '''INCLUDE YES/NO (used)
    '''END
    '''CONSTR UNIQUE
    '''OPP FLAGS (never used in Profiler)
    '''RAW DATA FROM V6 FILE - revert to original format - set in xml version 7 format by enxulsload function in PnWCodal.vb
    '''.... (used)
    '''UNITS (used)
    '''STEALTH (never used in Profiler)
    '''</remarks>
    Private Sub LoadV6Constructions(opini As iniReader.Inireader)
        Dim thisc As String
        Dim drc As DataRow
        Dim drresult() As DataRow
        ' Each construction takes 28 keys, or 29 when the total key count in [cons] divides by 29.
        ' Example: 87 keys give 29 and 84 give 28.
        Dim nrec As Short = 28
        Dim ischanged As Boolean = False
        Try
            Dim ncons = CShort(opini.ReadInteger("general", "cons"))
            If ncons > 0 Then
                'Determine if the file was version 2 model rec or version 1.
                Dim alreadyknown As String() = opini.GetSectionKeys("cons")
                If alreadyknown.Count Mod 29 = 0 Then
                    nrec = 29
                End If
                For k As Short = 1 To ncons * nrec Step nrec
                    thisc = opini.ReadString("cons", k, "")
                    ' Apostrophes are doubled so that a code containing one still forms a valid
                    ' filter. Codes already in the table are skipped.
                    drresult = PnWModel.clspnwmodel.Constructions_table.Select("code='" & thisc.Replace("'", "''") & "'")
                    If drresult.Count <= 0 Then
                        drc = PnWModel.clspnwmodel.Constructions_table.NewRow
                        ' File offsets 0-11 fill columns 0-11, offsets 15-22 fill columns 12-19,
                        ' and offset 24 onward fills column 20 onward. Offsets 12-14 and 23 are
                        ' skipped.
                        For i As Integer = 0 To 11
                            drc(i) = opini.ReadString("cons", k + i, "") 'the new model starts with voltage (same as version 1)
                        Next
                        For i As Integer = 15 To 22 'want t 24 not 25
                            drc(i - 3) = opini.ReadString("cons", k + i, "")
                        Next
                        'skip over ext model flags and opp for the moment
                        For i As Integer = 24 To nrec - 1
                            drc(i - 4) = opini.ReadString("cons", k + i, "") 'so compensate here
                        Next

                        'the end value contains the favourite - but v6 file  yes or no - need to convert to Boolean
                        If drc("favourite") = "yes" Then
                            drc("favourite") = True
                        Else
                            drc("favourite") = False
                        End If

                        Dim ans As MsgBoxResult = MsgBox("Adding construction " & drc("code") & " to the database", MsgBoxStyle.OkCancel, "Open file")
                        ' Cancel skips only this construction, and the loop goes on to the next.
                        If ans <> MsgBoxResult.Ok Then
                        Else
                            PnWModel.clspnwmodel.Constructions_table.Rows.Add(drc)
                            ischanged = True
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub

#End Region

#Region "XMLexchange"
    Friend Sub OpenXMLex(ByVal sFile As String)
        ProfileFunctions.modOpenandSave.OpenXMLex(sFile)
    End Sub
#End Region

    ''' <summary>
    ''' Tand, Sind and Cosd take degrees and work at Single precision, so Cosd(60) returns about
    ''' 0.5.
    ''' </summary>
    Private Function Tand(ByVal S1 As Single) As Single
        Return Math.Tan(S1 * Math.PI / 180)
    End Function


    Private Function Sind(ByVal S1 As Single) As Single
        Return Math.Sin(S1 * Math.PI / 180)
    End Function

    Private Function Cosd(ByVal S1 As Single) As Single
        Return Math.Cos(S1 * Math.PI / 180)
    End Function

End Module
