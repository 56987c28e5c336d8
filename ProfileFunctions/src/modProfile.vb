' Works on a pole profile held in shared data tables and passes single poles to a tip-load model.
' LoadTipDataAndGetReport1 copies one pole row into Polea and apiModel, loads its circuit rows
' through LoadTipTable and LoadCCTS, and runs one tip-load calculation per selected loading case.
' Other routines keep the tables in step when a pole is moved, renamed or deleted, or when all
' segments are cleared. A pole can also be written as a tipload_project XML stream. The base64
' file helpers and the degree-based trigonometry helpers stand on their own.
Imports System.Xml
Imports clsDXF
Imports ProfileDataCalcs
Imports ProfileDrawing
Imports PNWCommon
Imports clsProfileCommon
Imports PnWModel.clspnwmodel
Imports TiploadModule
Imports TiploadModel
Imports Structures
Imports ProfilerTables3
Imports TiploadModuleWPF

Public Module modProfile
    Friend hLcWnd, hLcDrw, hLcProp As Integer

    Public sdv As String
    Friend ImportFlag As Boolean
    Friend PDFreportFinished As Boolean
    Public FormActive As Boolean

    Private ccts() As String
    Public frmGrid0Return As String
    Public Const NotOp = "This feature is not enabled in this version"
    Public JustDrawing As Boolean

    Friend ss3 As String
    ''' <summary>
    ''' Holds the result of the latest CalcTipLoad call and is replaced on each loading case. Its
    ''' keys "load", "direction" and "vert" are always read, and "overlimit" is read only when it is
    ''' present.
    ''' </summary>
    Private dictRes As New Dictionary(Of String, Object)
    Public ProjRemarks As String = ""
    Public dRemarks As New Dictionary(Of Integer, String)

    Friend DetailstoPrint As New List(Of String)
    Friend collTips As New Collection
    Friend USConds As New Collection
    ''' <summary>
    ''' Built when the module first initialises, from the "optionsinipath" entry of the model's
    ''' CommonInfo dictionary, which must be a Dictionary(Of String, Object).
    ''' </summary>
    Friend optionsini As New iniReader.Inireader(CStr(CType(PnWModel.clspnwmodel.CommonInfo, Dictionary(Of String, Object))("optionsinipath")))

    ''' <summary>
    ''' Returns one block of text per calculated loading case, in the form CRLF + name + " Load " +
    ''' load + " @ " + direction + "°", then CRLF + "Vert load: " + vert. With DoCalc = False the
    ''' model is still loaded with the pole and its circuits, but the result is "". Any exception
    ''' shows a message box and returns "".
    ''' </summary>
    Public Function LoadTipDataAndGetReport1(ByVal dr As DataRow, Optional DoCalc As Boolean = True) As String
        Dim sRes As String
        Try
            Dim stayed As Boolean,
                st_dir, st_ht, st_angle As Single
            If Not IsDBNull(dr.Item("stayed")) AndAlso dr.Item("stayed") Then
                stayed = dr.Item("stayed")
                ' The three stay values are read together, so a bad value leaves that value and
                ' the ones after it at 0, while the pole still counts as stayed.
                Try
                    st_dir = CSng(dr.Item("staydir"))
                    st_ht = CSng(dr.Item("stayht"))
                    st_angle = CSng(dr.Item("stayangle"))
                Catch ex As Exception

                End Try


            Else
                stayed = False
            End If

            Dim PlantSelected As String, attht As Single, plantOrient As Single
            If Not IsDBNull(dr.Item("poleMountPlant")) AndAlso dr.Item("poleMountPlant") <> "" Then
                PlantSelected = dr.Item("poleMountPlant")
                ' An unreadable attach height or orientation leaves it at 0, while the plant
                ' itself stays selected.
                Try
                    attht = CSng(dr.Item("plantAttachHt"))
                    plantOrient = CSng(dr.Item("plantOrient"))
                Catch ex As Exception

                End Try

            Else
                PlantSelected = ""
            End If

            ' The span reduction factor is refreshed from the options before any load is
            ' calculated, so every case in this call uses the current setting.
            ReloadSpanReductionFactor()

            Dim sss As String = ""
            With Polea
                .HtAG = CSng(dr.Item("heightag"))
                .Length = CSng(dr.Item("length"))
                .ID = dr.Item("id")

                Dim thid As String = .ID
                ' Round poles use a single average diameter. When none is stored, one is estimated
                ' from the height above ground and written back into the row, so later reads of
                ' the row see that value. Other structures take their face and side widths and
                ' their orientation from the structure table.
                If IsPoleRound(dr.Item("structure")) Then
                    .Round = True
                    'checks if current pole has no diam and if so, puts average 
                    If IsDBNull(dr.Item("diam")) Then
                        dr.Item("diam") = apiModel.CalcAveDiam(.HtAG, "")
                    End If
                    .AveDiam = CSng(dr.Item("diam"))
                Else
                    .Round = False
                    If IsDBNull(dr.Item("strorient")) Then
                        .Orient = 0
                    Else
                        .Orient = CSng(dr.Item("strorient"))
                    End If
                    Dim theStruc As StructParameters = StructuresDB_orig(dr.Item("structure"))
                    .WidthFaceAve = theStruc.diamAvLong
                    .WidthSideAve = theStruc.diamAvTrans
                End If
                If Not IsDBNull(dr.Item("structure")) Then .Type = dr.Item("structure")
                ' The stay state is reset on every call, so stay values left from a previous pole
                ' cannot carry over to an unstayed one.
                apiModel.NumStays = 0
                apiModel.Stay1_attht = 0

                If stayed Then
                    apiModel.Stay1_attht = CSng(st_ht)
                    apiModel.Stay1_angle = CSng(st_angle)
                    apiModel.Stay1_dir = CSng(st_dir)
                    apiModel.Stay1Code = ""
                    apiModel.NumStays = 1
                End If


                If PlantSelected.Length > 0 Then
                    Dim plt As aPlant = PlantDB(PlantSelected)
                    PnWModel.clspnwmodel.Plant = plt
                    clspnwmodel.PlantAttHt = attht
                    clspnwmodel.PlantDir = plantOrient
                    ' Only one plant item is used. The second plant slot is always replaced with
                    ' an empty aPlant.
                    PnWModel.clspnwmodel.Plant2 = New aPlant
                Else
                    PnWModel.clspnwmodel.Plant = New aPlant
                    PnWModel.clspnwmodel.Plant2 = New aPlant
                End If


                If Not PnWModel.clspnwmodel.StressStrain Then

                    ' Without stress-strain, one tip table is loaded at a temperature argument of
                    ' -10000. Loading slots 1 to 7 are then checked, and only those with a
                    ' non-empty name that are marked selected set the wind, factor, ice and
                    ' temperature values and are calculated.
                    LoadTipTable(thid, -10000, False)
                    If DoCalc Then

                        Dim ll As String
                        For ii As Integer = 1 To 7
                            ll = "loading" & ii.ToString
                            Dim llname As String = PnWModel.clspnwmodel.GetPnWOpt(ll, "name", "").ToString
                            If llname.Length > 0 AndAlso PnWModel.clspnwmodel.GetPnWOpt(ll, "selected") Then
                                apiModel.WindPressOnPole = PnWModel.clspnwmodel.GetPnWOpt(ll, "windpole")
                                apiModel.WindPressOnConductors = PnWModel.clspnwmodel.GetPnWOpt(ll, "windcond")
                                apiModel.Ftfactor = PnWModel.clspnwmodel.GetPnWOpt(ll, "ftfactor")
                                apiModel.Wnfactor = PnWModel.clspnwmodel.GetPnWOpt(ll, "wnfactor")
                                apiModel.Gsfactor = PnWModel.clspnwmodel.GetPnWOpt(ll, "gsfactor")
                                apiModel.Gcfactor = PnWModel.clspnwmodel.GetPnWOpt(ll, "gcfactor")
                                apiModel.Loading = PnWModel.clspnwmodel.GetPnWOpt(ll, "ice")
                                apiModel.Temp = PnWModel.clspnwmodel.GetPnWOpt(ll, "temp")
                                apiModel.LoadTipData(Polea, LoadCCTS)
                                dictRes = apiModel.CalcTipLoad("", llname)

                                Dim sr As String = sss & vbCrLf & PnWModel.clspnwmodel.GetPnWOpt(ll, "name") & " Load " & dictRes("load").ToString & " @ " & dictRes("direction").ToString & "°"
                                sss = sr & vbCrLf & "Vert load: " & dictRes("vert").ToString
                                If dictRes.ContainsKey("overlimit") Then sss &= vbCrLf & "* Cct over tension limit *"
                            End If
                        Next
                    Else
                        apiModel.LoadTipData(Polea, LoadCCTS)
                    End If

                Else
                    ' With stress-strain, the pole's section comes from its first attachment row,
                    ' so a pole with no attachment row throws and ends in the message box. Each
                    ' section temperature row above 0 is matched by label to a loading slot, and
                    ' the tip table is reloaded at that row's temperature.
                    Dim rws() As DataRow = dt_seg_attpt.Select("id='" & thid & "'")
                    Dim seg As String = rws(0).Item("strsection")
                    rws = Dt_seg_temps.Select("strsection='" & seg & "' AND temp>0")
                    Dim rr As Short = rws.Count
                    Dim labl As String
                    Dim ll As Short
                    For ii As Short = 1 To rr
                        labl = rws(ii - 1).Item("label")
                        ' When no slot name matches the label, the loop ends with ll = 8, so the
                        ' id becomes "loading8".
                        For ll = 1 To 7
                            If PnWModel.clspnwmodel.GetPnWOpt("loading" & ll.ToString, "name", "") = labl Then Exit For
                        Next
                        Dim id As String = "loading" & ll.ToString
                        If PnWModel.clspnwmodel.GetPnWOpt(id, "selected") Then
                            Dim llname As String = PnWModel.clspnwmodel.GetPnWOpt(id, "name")
                            LoadTipTable(thid, rws(ii - 1).Item("temp"), False)
                            apiModel.WindPressOnPole = PnWModel.clspnwmodel.GetPnWOpt(id, "windpole")
                            apiModel.WindPressOnConductors = PnWModel.clspnwmodel.GetPnWOpt(id, "windcond")
                            apiModel.Ftfactor = PnWModel.clspnwmodel.GetPnWOpt(id, "ftfactor")
                            apiModel.Wnfactor = PnWModel.clspnwmodel.GetPnWOpt(id, "wnfactor")
                            apiModel.Gsfactor = PnWModel.clspnwmodel.GetPnWOpt(id, "gsfactor")
                            apiModel.Gcfactor = PnWModel.clspnwmodel.GetPnWOpt(id, "gcfactor")
                            apiModel.Loading = PnWModel.clspnwmodel.GetPnWOpt(id, "ice")
                            Dim thetemp As Single = rws(ii - 1).Item("temp")
                            apiModel.LoadTipData(Polea, LoadCCTS)
                            If DoCalc Then
                                dictRes = apiModel.CalcTipLoad("", llname)

                                sss = sss & vbCrLf & llname & " Load " & dictRes("load").ToString & " @ " & dictRes("direction").ToString & "°"
                                sss = sss & vbCrLf & "Vert load: " & dictRes("vert").ToString
                            End If
                        End If
                    Next
                End If

            End With
            ' The ice loading is cleared after each call.
            apiModel.Loading = ""
            sRes = sss
        Catch ex As Exception
            MsgBox("Error calculating tipload" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profile")
            sRes = ""
        End Try

        Return sRes
    End Function


    ''' <summary>
    ''' When the "srf" option is on, "srftype" is used as the index into the model's list of span
    ''' reduction factors. For example, a srftype of 2 selects the third entry. When the option is
    ''' off, the factor is set to "".
    ''' </summary>
    Private Sub ReloadSpanReductionFactor()
        Try
            If PnWModel.clspnwmodel.GetPnWOpt("tiploads", "srf") Then
                Dim arr As Array = apiModel.GetSRF_list
                apiModel.SRF = arr(PnWModel.clspnwmodel.GetPnWOpt("tiploads", "srftype"))
            Else
                apiModel.SRF = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' A structure that is Nothing, empty or not in the structure table counts as round. A
    ''' structure that is in the table is round only when its geometry flag is True.
    ''' </summary>
    Public Function IsPoleRound(ByVal stru As Object) As Boolean
        If IsNothing(stru) Then Return True
        If stru.ToString = "" Then Return True

        If StructuresDB_orig.Contains(stru.ToString) Then
            Dim theStru As StructParameters = StructuresDB_orig(stru.ToString)
            If theStru.geometry Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Flattens the tip table into a Collection keyed "NN_column". The row number counts only rows
    ''' whose angle is not null, so the second such row's "tension" column gets the key
    ''' "02_tension". A final "rowcount" entry holds how many rows were taken.
    ''' </summary>
    Private Function LoadCCTS() As Collection
        Dim colAllc As New Collection
        Dim NumberofRows As Int16 = 0
        For i As Integer = 0 To tTipTable.Rows.Count - 1
            If Not IsDBNull(tTipTable.Rows(i).Item("angle")) Then
                NumberofRows += 1
                For ii As Integer = 0 To tTipTable.Columns.Count - 1
                    colAllc.Add(tTipTable.Rows(i).Item(ii), Format(NumberofRows, "00") & "_" & tTipTable.Columns(ii).ColumnName)
                Next
            End If
        Next
        colAllc.Add(NumberofRows, "rowcount")
        Return colAllc
    End Function

    ''' <summary>
    ''' The whole file is read into memory and returned as one base64 string. Any failure, such as a
    ''' missing file, shows a message and returns "".
    ''' </summary>
    Public Function FileToBLOB(ByVal sFilePath As String) As String
        ' /***********************************************************************************\
        '  *  Name:           FileToBLOB                                                     *
        '  *  Description:    Reads in a specified bin file and returns its base64 content   *
        '  *                  as a base64Binary string                                       *
        '  *  Parameters:     sFilePath   - the specified bin file path                      *
        '  *  Returns:        the base64Binary string                                        *
        '  *  Sample usage:   sBinFileData = FileToBLOB( App.Path + "\test.bin" )            *
        ' \***********************************************************************************/

        Dim bFileData() As Byte = New [Byte](-1) {}
        Dim sDataBase8 As String = ""

        Try

            Dim oFile As New System.IO.FileStream(sFilePath, IO.FileMode.Open)
            Dim oBinaryReader As New System.IO.BinaryReader(oFile)
            bFileData = oBinaryReader.ReadBytes(oFile.Length)
            oBinaryReader.Close()
            ' Convert Byte[] data to Base64-encoded string
            sDataBase8 = System.Convert.ToBase64String(bFileData)

            Return sDataBase8

        Catch _Exception As Exception

            MsgBox("Error converting file content to XML: " & _Exception.Message)
            Return ""
        End Try

    End Function


    '/// <summary>
    '/// Write a base64-encoded binary string to a binary file at the specified path
    '/// </summary>
    '/// <param name="sFileData" type="string">The Base64-encoded binary string</param>
    '/// <param name="sFilePath" type="string">The target binary file path</param>
    '/// <usage>
    '/// Call the function by passing in the target Base64-encoded string and the target write path e.g. 
    '/// 
    '/// BLOBToFile( sBinFileData , App.Path + "\test.bin" )
    '/// 
    '/// </usage>
    '/// <returns>true</returns>
    Public Function BLOBToFile(ByVal sFileData As String, ByVal sFilePath As String) As Boolean

        ' FileMode.Create makes a new file or truncates an existing one. A string that is not
        ' valid base64 makes FromBase64String throw, which is caught, and False is returned.
        Dim bFileData() As Byte = New [Byte](-1) {}

        Try
            Using oFile As New System.IO.FileStream(sFilePath, IO.FileMode.Create)
                Dim oBinaryWriter As New System.IO.BinaryWriter(oFile)
                bFileData = System.Convert.FromBase64String(sFileData)
                oBinaryWriter.Write(bFileData)
                oBinaryWriter.Close()
            End Using

        Catch _Exception As Exception
            MsgBox("Error reconstituting file from the XML data: " & _Exception.Message)
            Return False
        End Try

        Return True
    End Function



    ''' <summary>
    ''' Maps each section a pole is attached to onto its attachment height. Two rows with the same
    ''' section make Add throw, so the message is shown and the entries added so far are returned.
    ''' </summary>
    Private Function WhatSegs(ByVal id As String) As Dictionary(Of String, Single)
        Dim dr As DataRow
        Dim res As New Dictionary(Of String, Single)
        Try
            Dim rws() As DataRow = dt_seg_attpt.Select("id='" & id & "'")
            If rws.Count > 0 Then
                For Each dr In rws
                    res.Add(dr.Item("strsection"), dr.Item("attht"))
                Next
            End If
            Return res


        Catch ex As Exception
            MsgBox("Error in Print" & vbCrLf, MsgBoxStyle.Information, "Print")
            Return res
        End Try
    End Function

    ''' <summary>
    ''' Removes the first profile row with this id, then the pole's segment entries. When no row
    ''' matches, rw(0) throws before the segments are touched.
    ''' </summary>
    Friend Sub DeletePole(ByVal sID As String)
        Try
            Dim rw() As DataRow = dt_profpoles.Select("id='" & sID & "'")
            rw(0).Delete()

            'delete pole from segments
            DeleteaPoleFromSegs(sID)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' The chainage is stored rounded to 2 decimals, for example 123.456 becomes 123.46. Easting
    ''' and northing come from the ground line at the unrounded chainage. The segment attachment
    ''' rows then get the rounded value read back from the row.
    ''' </summary>
    Public Sub MoveaPole(ByVal ID As String, ByVal newCh As Single)
        Try
            Dim rws() As DataRow = dt_profpoles.Select("id='" & ID & "'")
            Dim thePole As DataRow = rws(0)
            thePole.BeginEdit()
            thePole.Item("distance") = Math.Round(newCh, 2)

            Dim nxy As XY = GroundLine.GetENfromChainage(newCh)
            Dim eee As Double = nxy.X
            Dim nnn As Double = nxy.Y
            thePole.Item("easting") = Math.Round(eee, 2)
            thePole.Item("northing") = Math.Round(nnn, 2)
            thePole.EndEdit()
            UpdateSegmentPoleChainage(ID, thePole.Item("distance"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Every attachment row of the pole is given the same chainage, whatever section it belongs to.
    ''' </summary>
    Public Sub UpdateSegmentPoleChainage(ByVal ID As String, ByVal Ch As Single)
        Try
            Dim rws() As DataRow = dt_seg_attpt.Select("id='" & ID & "'")
            For Each rw As DataRow In rws

                rw.Item("chain") = Ch
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the id of the first pole, in table order, whose distance lies within 4 of X. For
    ''' example, a pole at 102.5 matches X = 100. When no pole is that close, the result is Nothing.
    ''' </summary>
    Public Function GetIDfromChainage(ByVal X As Single)
        For Each row As DataRow In dt_profpoles.Rows
            If (Math.Abs(row.Item("distance") - X) <= 4) Then Return row.Item("id")

        Next

    End Function
    ''' <summary>
    ''' Computes the inverse hyperbolic sine as ln(X + sqrt(X² + 1)). For example, X = 0 gives ln 1
    ''' = 0.
    ''' </summary>
    Public Function InvSinh(ByVal X As Single) As Single
        Return Math.Log(X + Math.Sqrt(X * X + 1))
    End Function
    ''' <summary>
    ''' Takes degrees, so Sin(30) is about 0.5.
    ''' </summary>
    Public Function Sin(ByVal deg As Single) As Single
        Return Math.Sin(deg * Math.PI / 180)
    End Function

    Public Function Cos(ByVal deg As Single) As Single
        Return Math.Cos(deg * Math.PI / 180)
    End Function
    ''' <summary>
    ''' Builds a single-pole tipload_project document. Missing diameter, structure and orientation
    ''' become "", "User Defined" and "0". The second stay is always written as zeros and unchecked.
    ''' The plant attributes are added only when a plant is set. When an error is caught, the
    ''' function ends without a Return and gives Nothing.
    ''' </summary>
    Friend Function SaveAsTiploadProjectStream0(ByVal drThePole As DataRow) As IO.MemoryStream

        'this saves a single pole into an XML file to load in Tipload
        Dim doc As New XmlDocument()
        Try
            With drThePole
                Dim sID As String = .Item("id")
                Dim xEle, xxEle, xSubEle, xChild As XmlElement
                Dim xN As String
                Dim i As Int16
                xEle = doc.CreateElement("tipload_project")
                ' The title attribute holds the pole id. RenameExtTiploads looks for exactly this
                ' attribute text when a pole is renamed.
                xEle.SetAttribute("saved", Now)
                xEle.SetAttribute("title", sID)
                xEle.SetAttribute("ht", .Item("heightag"))
                xEle.SetAttribute("length", .Item("length"))
                xEle.SetAttribute("sink", .Item("sunk"))
                If Not IsDBNull(.Item("diam")) Then
                    xEle.SetAttribute("diam", .Item("diam"))
                Else
                    xEle.SetAttribute("diam", "")
                End If
                If Not IsDBNull(.Item("structure")) Then
                    xEle.SetAttribute("poletype", .Item("structure"))
                Else
                    xEle.SetAttribute("poletype", "User Defined")
                End If
                If Not IsDBNull(.Item("strorient")) Then
                    xEle.SetAttribute("orient", .Item("strorient"))
                Else
                    xEle.SetAttribute("orient", "0")
                End If

                SaveElem(xEle, "stay1_dir", .Item("staydir"))
                SaveElem(xEle, "stay1_angle", .Item("stayangle"))
                SaveElem(xEle, "stay1_att_ht", .Item("stayht"))
                ' A null stayed flag is written as the text "False" rather than passing through
                ' SaveElem's "0" default.
                SaveElem(xEle, "stay1_checked", If(IsDBNull(.Item("stayed")), CStr(False), CStr(.Item("stayed"))))
                SaveElem(xEle, "stay2_dir", "0")
                SaveElem(xEle, "stay2_angle", "0")
                SaveElem(xEle, "stay2_att_ht", "0")
                SaveElem(xEle, "stay2_checked", CStr(False))

                If Not IsDBNull(.Item("poleMountPlant")) AndAlso .Item("poleMountPlant").ToString.Length > 0 Then
                    SaveElem(xEle, "plant1", .Item("poleMountPlant"))
                    SaveElem(xEle, "plant_attht", .Item("plantAttachHt"))
                    SaveElem(xEle, "plant_dir", .Item("plantOrient"))
                    SaveElem(xEle, "plant_checked", CStr(True))
                End If


                Dim tt As New DataTable
                tt = PutCCTsinTipload()
                xxEle = doc.CreateElement("ccts")
                ' Only circuit rows with a non-empty angle become cct elements, matching the
                ' filter in LoadCCTS.
                For Each drr As DataRow In tt.Rows
                    If drr.Item("angle").ToString <> "" Then
                        xSubEle = doc.CreateElement("cct")
                        For i = 0 To tt.Columns.Count - 1
                            Try
                                xN = tt.Columns(i).ColumnName
                                ' Column names are turned into XML element names by replacing
                                ' spaces with underscores and dropping percent signs. For example,
                                ' "Max %" becomes "Max_".
                                xN = xN.Replace(" ", "_")
                                xN = xN.Replace("%", "")
                                xChild = doc.CreateElement(xN)
                                ' Appending "" turns a DBNull value into an empty string. A field
                                ' that still fails is reported and left out, and the rest of the
                                ' row is kept.
                                xChild.InnerText = drr.Item(i) & ""

                                xSubEle.AppendChild(xChild)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try

                        Next

                        xxEle.AppendChild(xSubEle)
                    End If
                Next
                xEle.AppendChild(xxEle)

                doc.AppendChild(xEle)
                Dim memStream As New IO.MemoryStream()
                ' Saving leaves the stream position after the written XML.
                doc.Save(memStream)
                Return memStream

            End With

        Catch ex As Exception
            MsgBox("Error in Save" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Save")
        End Try

    End Function


    ''' <summary>
    ''' A DBNull or empty value is written as "0", so every attribute written this way is present
    ''' and not empty.
    ''' </summary>
    Public Sub SaveElem(ByVal root As XmlElement, ByVal key As String, ByVal value As Object)
        Try
            Dim xn As String
            If IsDBNull(value) OrElse value.ToString.Length = 0 Then
                xn = "0"
            Else
                xn = value.ToString
            End If
            root.SetAttribute(key, xn)
        Catch ex As Exception
            MsgBox("error with " & key & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a copy of tTipTable, so work done on the result does not change the live tip table.
    ''' On error it shows a message and returns Nothing.
    ''' </summary>
    Friend Function PutCCTsinTipload() As DataTable
        Try
            Dim tbl As New DataTable
            tbl = apiModel.TipTable()
            tbl = tTipTable.Copy
            Return tbl
        Catch ex As Exception
            MsgBox(ex.Message, , "PutinStrings")
        End Try
    End Function
    ''' <summary>
    ''' Clears all segment tables and collections, then blanks the segment column of every
    ''' construction row, so no construction still names a deleted segment.
    ''' </summary>
    Public Sub DeleteAllSegments()
        dt_segments.Rows.Clear()
        dt_seg_attpt.Rows.Clear()
        Dt_seg_temps.Rows.Clear()
        Dt_cctLabels.Rows.Clear()
        SegXML.Clear()
        ExternalTiploads.Clear()
        CCTsegs.Clear()

        collCCTlabels.Clear()
        RemoveSegmentsFromConstructions()
    End Sub
    Private Sub RemoveSegmentsFromConstructions()
        Try
            For Each dr As DataRow In dt_constr.Rows
                dr.Item("segment") = ""
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Renames a pole's references in the constructions, the left and right poles of the circuit
    ''' labels, the segment attachments and the external tip loads. The profile pole row itself is
    ''' not changed here.
    ''' </summary>
    Public Sub RenamePole(ByVal NewPoleID As String, ByVal OldPoleID As String)
        Try


            Dim newid As String = NewPoleID
            'change all occurrences of old pole ID to new one

            'tables: constructions, cctLabels (for ch search), seg_attpt
            Dim rows() As DataRow = dt_constr.Select("pole='" & OldPoleID & "'")
            If rows.Count > 0 Then
                For Each row As DataRow In rows
                    row.BeginEdit()
                    row.Item("pole") = newid
                    row.EndEdit()
                Next
            End If

            rows = Dt_cctLabels.Select("lpole='" & OldPoleID & "'")
            If rows.Count > 0 Then
                For Each row As DataRow In rows
                    row.BeginEdit()
                    row.Item("lpole") = newid
                    row.EndEdit()
                Next
            End If

            rows = Dt_cctLabels.Select("rpole='" & OldPoleID & "'")
            If rows.Count > 0 Then
                For Each row As DataRow In rows
                    row.BeginEdit()
                    row.Item("rpole") = newid
                    row.EndEdit()
                Next
            End If

            rows = dt_seg_attpt.Select("id='" & OldPoleID & "'")
            If rows.Count > 0 Then
                For Each row As DataRow In rows
                    row.BeginEdit()
                    row.Item("id") = newid
                    row.EndEdit()
                Next
            End If

            RenameExtTiploads(NewPoleID, OldPoleID)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' The old entry is replaced by a new XMLfilecontents under the new key, because a Collection
    ''' entry cannot be re-keyed in place. The stored XML text has its exact title="old" attribute
    ''' rewritten to the new id, which matches the form SaveAsTiploadProjectStream0 writes.
    ''' </summary>
    Private Sub RenameExtTiploads(ByVal newPoleID As String, ByVal oldPoleID As String)
        Try


            If ExternalTiploads.Contains(oldPoleID) Then
                Dim flCont As Object = ExternalTiploads(oldPoleID)
                Dim newXML As New XMLfilecontents
                newXML.ID = newPoleID
                newXML.aDict = flCont.adict
                newXML.filecontents = flCont.filecontents.Replace("title=""" & oldPoleID & """", "title=""" & newPoleID & """")
                ExternalTiploads.Remove(oldPoleID)
                ExternalTiploads.Add(newXML, newPoleID)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub
    Public dtConstrRules As New DataTable
End Module
