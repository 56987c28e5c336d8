' Saves and loads profile projects held in the shared ds_Prof dataset and its module-level table
' variables. Saving writes an XML document with a profile_project root, one element per table,
' then CDATA blocks for external pole data, segment XML and base64 photos. Before the tables are
' written, the conductor table, the SegLengths table and a pole-type table are rebuilt from the
' current segments and poles. Loading through OpenXMLex clears ds_Prof, refills the tables from
' the XML, then registers unknown conductors and blanks structures and constructions that do not
' resolve. Separate v6 routines read INI-style files section by section, and ShareProfile and
' ImportAsharedProfile run the same save and open path through a zip folder.
Imports PNWCommon
Imports PnWModel
Imports Structures
Imports System.Xml
Imports clsProfileCommon.ProfileCommon

''' <summary>
''' State here is shared by every caller: SaveFile hands FileNameToSaveTo to a worker thread, and
''' OpenXMLex fills FileInfoDict as well as the module-level tables that
''' SaveProfileFileAsXMLDocument later reads.
''' </summary>
Public Module modOpenandSave
    ''' <summary>
    ''' Raised from the save worker thread after the file is written and the changed flag is
    ''' cleared, so handlers run on that thread and not on the UI thread. Nothing raises it when the
    ''' dialog is cancelled or the save throws.
    ''' </summary>
    Public Event FileHasBeenSaved()
    ''' <summary>
    ''' Set by SaveFile just before the worker thread starts and read by SaveFileEX on that thread.
    ''' An empty value makes SaveFileEX ask for a path with a save dialog.
    ''' </summary>
    Public FileNameToSaveTo As String = ""
    ''' <summary>
    ''' Cleared and refilled by GetFileInfo each time a file is opened, with the keys Author,
    ''' Created, Last Saved and Option Set.
    ''' </summary>
    Public FileInfoDict As New Dictionary(Of String, String)

#Region "SaveFile"

    ''' <summary>
    ''' Returns True only when the user picks Cancel, which tells the caller to stop what it was
    ''' doing. There is no prompt when the project holds no poles and the ground is still the
    ''' two-point default (chainage 0 and 200, both at level 0), or when nothing changed since the
    ''' last save.
    ''' </summary>
    Public Function DoYouWantToSaveCurrentProject() As Boolean
        'Check if we need to save the existing project
        If dt_profpoles.Rows.Count > 0 OrElse
            Not (dt_ground.Rows.Count = 2 AndAlso
            dt_ground.Rows(0).Item("chainage") = 0 AndAlso
            dt_ground.Rows(0).Item("level") = 0 AndAlso
            dt_ground.Rows(1).Item("chainage") = 200 AndAlso
            dt_ground.Rows(1).Item("level") = 0) _
                      Then
            If DatatablesChangedSinceLastSave Then
                Select Case MsgBox("Do you want to save this profile?",
                                   MsgBoxStyle.YesNoCancel, "Profile")
                    Case MsgBoxResult.Yes
                        ' SaveFile returns before the file is written, so the flag is cleared here
                        ' at once; SaveFileEX clears it again after a successful write.
                        SaveFile()
                        DatatablesChangedSinceLastSave = False
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Cancel
                        Return True
                End Select
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds a "poletypes" table holding the full definition of each pole type used by the profile
    ''' poles and adds it to ds_Prof. SaveFileEX removes the table again after the file is written,
    ''' so it is only present around a save.
    ''' </summary>
    Private Sub GrabPoleTypesAndAddToDataset()
        Try
            Dim dv As New DataView(dt_profpoles)
            ' Passing True makes ToTable return distinct values, e.g. poles with structures "A",
            ' "A" and "B" give two rows.
            Dim dt As DataTable = dv.ToTable(True, "structure")
            Dim dtnew As New DataTable
            ' Clone copies only the schema, so the new table has the Poles_Table columns and the
            ' ItemArray copy below lines up column by column.
            dtnew = clspnwmodel.Poles_Table.Clone
            dtnew.TableName = "poletypes"
            For Each dr As DataRow In dt.Rows
                Dim strPoleType = dr("structure").ToString.Trim.ToLower
                ' The test runs on trimmed lower-case text, so " None " or "User Defined" are
                ' skipped as well.
                If strPoleType = "" OrElse strPoleType = "none" OrElse strPoleType = "user defined" Then Continue For
                ' The lookup uses the original untrimmed text, and single quotes are doubled to
                ' fit DataTable.Select filter syntax, e.g. O'Neil becomes 'O''Neil'.
                Dim fdr = clspnwmodel.Poles_Table.Select("code='" & dr("structure").ToString.Replace("'", "''") & "'")
                If fdr.Count > 0 Then
                    Dim fds = dtnew.NewRow
                    fds.ItemArray = fdr(0).ItemArray
                    dtnew.Rows.Add(fds)
                Else
                    ' Codes not found in Poles_Table are resolved through DataTablesFunctions; a
                    ' Nothing result adds no row.
                    Dim fds = DataTablesFunctions.RetrievePoleTypeFromCollection(dtnew, dr("structure"))
                    If Not IsNothing(fds) Then dtnew.Rows.Add(fds)
                End If
            Next
            Try
                ' Remove throws when no poletypes table is present, as on a first save, and that
                ' exception is ignored on purpose.
                ds_Prof.Tables.Remove("poletypes")
            Catch ex As Exception
            End Try
            ' The table is added only when at least one type was resolved.
            If dtnew.Rows.Count > 0 Then ds_Prof.Tables.Add(dtnew)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the SegLengths table with one row per new segment: its conductor and a rounded total
    ''' conductor length for the strain section. SaveProfileFileAsXMLDocument calls it before
    ''' writing, and OpenXMLex skips the table on load because it is rebuilt each save.
    ''' </summary>
    Private Sub GenerateSegmentData()
        Dim seglen As Single
        Try
            ' The first call creates the table with two untyped columns; later calls only clear
            ' its rows so segments are never listed twice.
            If Not ds_Prof.Tables.Contains("SegLengths") Then
                ds_Prof.Tables.Add("SegLengths")
                ds_Prof.Tables("SegLengths").Columns.Add("conductor")
                ds_Prof.Tables("SegLengths").Columns.Add("length")
            Else
                ds_Prof.Tables("SegLengths").Rows.Clear()
            End If
            Dim amount As Single
            Dim cSeg As Single
            Dim adjust As Single
            Dim numCond As Short
            ' The profiler/segadd option picks the allowance mode and defaults to percent, with
            ' segaddnumber defaulting to 0.
            If clspnwmodel.GetPnWOpt("profiler", "segadd", "percent") = "percent" Then
                ' Percent mode scales the length: segaddnumber 5 gives adjust = 1.05 and no fixed
                ' amount.
                adjust = 1 + clspnwmodel.GetPnWOpt("profiler", "segaddnumber", "0") / 100
                amount = 0
            Else
                adjust = 1
                ' Any other mode adds segaddnumber as a fixed length and leaves the scale at 1.
                amount = clspnwmodel.GetPnWOpt("profiler", "segaddnumber", "0")
            End If
            For Each dr As DataRow In dt_segments.Rows
                ' Only rows flagged new get a length row.
                If dr.Item("new") Then
                    ' When useconstr is set the conductor count comes from the construction's
                    ' attachment heights; a DBNull flag falls back to the numconds column.
                    If Not IsDBNull(dr.Item("useconstr")) AndAlso dr.Item("useconstr") Then
                        numCond = GetNumberOfConductors(dr)
                    Else
                        numCond = dr.Item("numconds")
                    End If
                    cSeg = modCommonStuff.GetSegmentLength(dr.Item("strainsect")) * numCond * adjust + amount
                    ' Worked example: a 100 m strain section, 3 conductors and 5 percent give 315;
                    ' a cSeg of 315.2 becomes 315.7 and rounds to 316.
                    seglen = Math.Round(cSeg + 0.5, 0)
                    ' The length is stored as text, matching the untyped column made above.
                    ds_Prof.Tables("SegLengths").Rows.Add(dr.Item("conductor"), seglen.ToString)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation,
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Counts conductors for a segment from the construction on its strain section. The first
    ''' dt_seg_attpt row for the section gives the construction text, which is looked up in
    ''' ConstrDB.
    ''' </summary>
    Public Function GetNumberOfConductors(dr As DataRow) As Short

        Dim anumattachpts As Short
        'get the strain section
        Try
            ' When the strain section has no rows, drw(0) throws and the catch returns the
            ' default.
            Dim drw() As DataRow = dt_seg_attpt.Select("strsection='" & dr.Item("strainsect").ToString.Replace("'", "''") & "'")
            Dim strConstr As String = drw(0).Item("constr")
            ' The text before "(" is the construction code, e.g. "ABC (2)" gives "ABC ", trimmed
            ' to "ABC", the same "code (n)" form LoadV6Poles writes into descr.
            Dim t = strConstr.Split("(")
            Dim con = modDBs.ConstrDB.Item(t(0).Trim)
            Dim constrInfo As aConstr
            constrInfo = CType(con, aConstr)
            anumattachpts = constrInfo.numAttachPts
            ' The count is the number of ";"-separated attachment heights, e.g. "7.5;7.0;6.5"
            ' gives 3.
            anumattachpts = constrInfo.attachHt.Split(";").Count
            Return anumattachpts
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation,
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' On any failure the message is shown and three conductors are assumed.
            Return 3
        End Try
    End Function

    ''' <summary>
    ''' An empty aFile makes the worker show a save dialog; any other value is written straight to
    ''' that path.
    ''' </summary>
    Public Sub SaveFile(Optional aFile As String = "")
        FileNameToSaveTo = aFile
        ' The save runs on its own STA thread, which the save dialog needs. This call returns
        ' before the file is written, and FileHasBeenSaved marks the end of the save.
        Dim t1 As New Threading.Thread(AddressOf SaveFileEX)
        t1.SetApartmentState(Threading.ApartmentState.STA)
        ' Each call starts a new thread, and all of them read the one shared FileNameToSaveTo
        ' field.
        t1.Start()
    End Sub

    ''' <summary>
    ''' Thread body for SaveFile: it picks the target path, builds the XML document, writes it, and
    ''' then signals completion through FileHasBeenSaved.
    ''' </summary>
    Private Sub SaveFileEX()
        Try
            Dim strFileToOpen As String

            If FileNameToSaveTo.Length = 0 Then
                Dim mydialog As System.Windows.Forms.SaveFileDialog
                mydialog = New System.Windows.Forms.SaveFileDialog
                With mydialog
                    .Filter = "*.pnwx|*.pnwx"

                    ' The dialog suggests the project title as the file name.
                    If ProjTitle.Length > 0 Then
                        .FileName = ProjTitle & ".pnwx"
                    Else
                        .FileName = ""
                    End If

                    Dim res As Boolean = .ShowDialog = System.Windows.Forms.DialogResult.OK
                    ' Cancelling the dialog exits without writing, without raising
                    ' FileHasBeenSaved and without clearing the changed flag.
                    If Not res Then Exit Sub
                    strFileToOpen = .FileName
                    ' SavedFileName changes only when the path comes from the dialog; a path
                    ' passed to SaveFile leaves it as it was.
                    SavedFileName = strFileToOpen
                End With
            Else
                strFileToOpen = FileNameToSaveTo
            End If

            Dim cdoc As XmlDocument
            cdoc = Nothing

            ' The document is built on this worker thread from the shared tables as they are at
            ' this moment.
            cdoc = SaveProfileFileAsXMLDocument()
            cdoc.Save(strFileToOpen)

            ' Removes the pole-type table that GrabPoleTypesAndAddToDataset added during the
            ' build.
            If ds_Prof.Tables.Contains("poletypes") Then _
                ds_Prof.Tables.Remove("poletypes")
            DatatablesChangedSinceLastSave = False

            ' Exceptions thrown by event handlers are swallowed so they are not reported as a
            ' failed save.
            Try
                RaiseEvent FileHasBeenSaved()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            Call MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole project as an XmlDocument. It first refreshes Dt_conds, SegLengths and the
    ''' pole types, then writes root attributes, each table in a fixed order and the CDATA blocks.
    ''' After an error message it returns Nothing.
    ''' </summary>
    Public Function SaveProfileFileAsXMLDocument() As XmlDocument


        Dim xmldoc As New XmlDocument
        Dim pNode, TNode, ChildNode, fileInfoNode As XmlElement

        Dim strParameter As String = ""

        Try
            ' The options INI file supplies the name of the active option set, which is recorded
            ' so OpenXMLex can warn when a file was saved under another set.
            Dim optIniReader = New iniReader.Inireader(CStr(clspnwmodel.CommonInfo("optionsinipath")))

            'First update the conductor dtatables from the tables into the db
            Dim dv As New DataView(dt_segments)
            Dim dt As DataTable = dv.ToTable(True, "conductor")
            ' Dt_conds is rebuilt from the distinct conductors that segments use, so conductors no
            ' segment uses drop out, and codes missing from CondsDB are left out.
            Dt_conds.Rows.Clear()
            For Each dr As DataRow In dt.Rows
                ' Segments with no conductor add no row.
                If IsDBNull(dr("conductor")) Then Continue For
                Dim strCond As String = dr("conductor")
                Dim NDR As DataRow = Dt_conds.NewRow

                If CondsDB.Contains(strCond) Then
                    Dim Cond = CType(CondsDB(strCond), CondParameters)
                    NDR("Code") = Cond.Code
                    NDR("Name1") = Cond.Name1
                    NDR("Name2") = Cond.Name2
                    NDR("Material") = Cond.Material
                    NDR("Insulation") = Cond.Insulation
                    NDR("Mass_kg_m") = Cond.Mass
                    NDR("NomDia_mm") = Cond.Diam
                    NDR("ModElast_Gpa") = Cond.ModElast
                    NDR("CSA_mm2") = Cond.CSA
                    NDR("ExpCoeff__C") = Cond.ExpCoeff
                    NDR("CBL_kN") = Cond.CBL
                    NDR("Resistance") = Cond.Resistance
                    NDR("TempCoef") = Cond.TempCoeff
                    NDR("setName") = Cond.SetName
                    NDR("stayWire") = Cond.Staywire
                    Dt_conds.Rows.Add(NDR)
                End If
            Next

            ' The first-save stamp is set only once; OpenXMLex restores it from the file, so it
            ' survives later saves.
            If FileFirstSaved = "" Then FileFirstSaved = Now.ToString

            'create segment lengths in case needed

            GenerateSegmentData()

            'Extract a usefuk list of pole types for ease of access by other softwar later

            GrabPoleTypesAndAddToDataset()


            Dim tName = "general data"

            'Create the root node - project
            fileInfoNode = xmldoc.CreateElement("profile_project")
            ' Unlike first_saved, the saved attribute is rewritten with the current time on every
            ' save.
            fileInfoNode.SetAttribute("saved", Now.ToString)
            Dim currentoption = optIniReader.ReadString("misc", "currentoptionsfile", "")
            fileInfoNode.SetAttribute("currentoption", currentoption)
            fileInfoNode.SetAttribute("title", ProjTitle)
            fileInfoNode.SetAttribute("created_by", Environment.UserName)
            fileInfoNode.SetAttribute("ground_type", gndType)
            fileInfoNode.SetAttribute("first_saved", FileFirstSaved)
            fileInfoNode.SetAttribute("pnw_version", clspnwmodel.CommonInfo("version_full"))
            fileInfoNode.SetAttribute("profile_version", ProfileModuleVersion)
            ' Line breaks in the remarks become "$$" so they fit in an attribute, e.g. "a" newline
            ' "b" is stored as "a$$b". GetFileInfo turns them back on load.
            fileInfoNode.SetAttribute("remarks", ProjRemarks.Replace(vbNewLine, "$$"))

            ' Each table becomes an element named after its TableName. The reader matches elements
            ' to ds_Prof tables by name, so this order only sets their order in the file.
            Dim lstTables() As DataTable = {dt_ground, dt_profpoles,
                                           dt_segments, Dt_conds, Dt_CCTs, dt_seg_attpt,
                                           Dt_seg_temps, dt_constr, Dt_remarks, Dt_cctLabels,
                                           Dt_profobject, ds_Prof.Tables("seglengths")}
            ' sequence is reused below as the column index.
            Dim sequence As Short = 0
            For Each adt As DataTable In lstTables

                pNode = xmldoc.CreateElement(adt.TableName)
                For Each drow In adt.Rows
                    ' Each row element has the same name as its table element; XElementToDataTable
                    ' finds rows by that shared name.
                    TNode = xmldoc.CreateElement(adt.TableName) 'create table node

                    tName = adt.TableName & " data"
                    For sequence = 0 To adt.Columns.Count - 1
                        strParameter = adt.Columns(sequence).ColumnName
                        ' Spaces become underscores and "%" is dropped so column names are valid
                        ' element names; e.g. "Max %CBL" is written as "Max_CBL". OpenXMLex
                        ' reverses this for every table except the conductor table.
                        strParameter = strParameter.Replace(" ", "_")
                        strParameter = strParameter.Replace("%", "")
                        ChildNode = xmldoc.CreateElement(strParameter)
                        Try 'Sometimes triggered by bad file
                            ' Each field is in its own Try, so one value that cannot be written
                            ' shows a message and the remaining fields are still written.
                            ChildNode.InnerText = drow.Item(sequence) & ""
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                        Try
                            TNode.AppendChild(ChildNode)
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    Next
                    Try
                        pNode.AppendChild(TNode)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                Try
                    Call fileInfoNode.AppendChild(pNode)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

            ' The CDATA blocks go after the table elements and before the root is attached to the
            ' document.
            SetupCDData(xmldoc, fileInfoNode)

            'Add it to the XML document
            xmldoc.AppendChild(fileInfoNode) 'save as page node


            Return xmldoc

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GoTo getout
        End Try

getout:


    End Function

    ''' <summary>
    ''' Appends three kinds of CDATA child to the root: external pole data under "pole_" names,
    ''' segment XML under its encoded id, and base64 photos under "image_" names. OpenXMLex routes
    ''' each kind back by these name patterns.
    ''' </summary>
    Private Sub SetupCDData(doc As XmlDocument, root As XmlElement)
        Try
            Dim cdata As XmlCDataSection
            Dim stringdata As String


            Dim cnode As XmlElement

            Dim filenode As String
            Dim fn As Short
            ' ExternalTiploads is a one-based Collection; with no items the loop does not run.
            For fn = 1 To ExternalTiploads.Count

                ' The "pole_" prefix sends the block to ProcessXMLpoleInfo on load, and encoding
                ' the id gives a valid element name that DecodeXMLname reverses.
                cnode = doc.CreateElement("pole_" & EncodeXMLname(ExternalTiploads.Item(fn).id))
                stringdata = ExternalTiploads.Item(fn).filecontents.ToString
                cdata = doc.CreateCDataSection(stringdata)
                cnode.AppendChild(cdata)
                root.AppendChild(cnode)

            Next

            ' Segment XML gets no prefix; on load only elements whose name contains "ccts" go back
            ' into SegXML.
            For fn = 1 To SegXML.Count

                cnode = doc.CreateElement(EncodeXMLname(SegXML.Item(fn).id))
                stringdata = SegXML.Item(fn).filecontents.ToString
                cdata = doc.CreateCDataSection(stringdata)
                cnode.AppendChild(cdata)
                root.AppendChild(cnode)

            Next

            For Each drp As DataRow In dt_profpoles.Rows
                Dim imagepath = ""
                Dim filePath = ""
                ' Photos that are DBNull, blank or the text "false" are skipped.
                If Not IsDBNull(drp.Item("photo")) AndAlso
                           drp.Item("photo").ToString.Trim.Length > 0 AndAlso
                           drp.Item("photo") <> "false" Then
                    ' A photo path that exists on disk is read directly.
                    If IO.File.Exists(drp.Item("photo")) Then
                        imagepath = drp.Item("photo")
                        filePath = imagepath
                    Else
                        'See if available as a resource
                        If collImages.Contains(drp.Item("photo")) Then
                            ' Otherwise collImages may map the photo path to a temp file, which
                            ' ProcessImagesInXML writes when a saved file is opened. This lets a
                            ' project reopened on another machine save its photos again under
                            ' their original path.
                            imagepath = collImages(drp.Item("photo"))
                            filePath = drp.Item("photo")
                        End If
                    End If
                    If IO.File.Exists(imagepath) OrElse IO.File.Exists(filePath) _
                        Then
                        Dim imageBytes() As Byte = IO.File.ReadAllBytes(imagepath)
                        ' The image bytes are stored as base64 text inside a CDATA section.
                        Dim Base64 As String = Convert.ToBase64String(imageBytes)
                        cdata = doc.CreateCDataSection(Base64)
                        filenode = "image_" & filePath
                        ' The element is named from the original photo path and not from the temp
                        ' file path, so the photo keeps its name across a save and reopen;
                        ' DecodeFilePath reverses the encoding.
                        filenode = EncodeFilePath(filenode)
                        cnode = doc.CreateElement(filenode)
                        cnode.AppendChild(cdata)
                        root.AppendChild(cnode)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                                             System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
#End Region

#Region "Open profile file"

    ''' <summary>
    ''' Reads a v6 INI-style profile file. It checks that general/type is "profile", clears ds_Prof,
    ''' and then loads custom pole types, ground points, poles with their constructions, and
    ''' conductors, in that order.
    ''' </summary>
    Friend Function v6FileLoaded(sfile As String) As Boolean

        Try
            Dim opini As New iniReader.Inireader(sfile)

            Dim ftype As String = opini.ReadString("general", "type")
            If ftype <> "profile" Then
                MsgBox("That is not a profile file", MsgBoxStyle.Information, "Profile")
                Return False
            End If

            ' DataSet.Clear removes the rows of every table but keeps the tables and their
            ' schemas.
            ds_Prof.Clear()


            ' Pole types are registered before the poles are loaded, because the poles refer to
            ' structure codes.
            Getv6CustomPoles(opini)

            LoadV6Gnd(opini)

            Dim lstAddedPoletypes As New List(Of String)
            ' LoadV6Poles returns "pole$segment$descr" strings, one per construction matched to a
            ' circuit.
            lstAddedPoletypes = LoadV6Poles(opini)

            GetCondFromv6(opini)

            MsgBox("v6 load not completed")
            Return False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds custom pole types from the "struc" section, where each type takes 32 consecutive
    ''' numbered keys, so type 2 uses keys 33 to 64. Each key is placed in a Poles_Table row column
    ''' through GetTableColumns, and each finished row goes to apiModel.
    ''' </summary>
    Public Sub Getv6CustomPoles(opini As iniReader.Inireader)
        Try
            Dim p As String
            ' The count comes from general/struc and defaults to "0", in which case no types are
            ' read.
            Dim numpoletypes As Short = CType(opini.ReadString("general", "struc", "0"), Short)
            Dim dr As DataRow
            Dim start As Short
            Dim stringVal As String
            Dim hColumns = GetTableColumns()

            For sctn As Integer = 1 To numpoletypes
                dr = clspnwmodel.Poles_Table.NewRow
                start = 1
                For value = start To 32
                    p = opini.ReadString("struc", CStr((sctn - 1) * 32 + value), "")
                    ' Positions 23 to 25 hold comma-separated values, and only their third field
                    ' is kept in the limit columns.
                    Select Case value
                        Case 23
                            dr("limitultimate") = Extract1(p)
                        Case 24
                            dr("limitultimatetrans") = Extract1(p)
                        Case 25
                            dr("limitdownult") = Extract1(p)
                        Case Else
                            If p <> "" Then
                                ' Position value maps to column key value - 1, e.g. position 1
                                ' gives key "0", which is code, and position 9 gives "8", which is
                                ' defHeight. Empty keys leave the row's default in place.
                                stringVal = hColumns.Item(CStr(value - 1))
                                Select Case clspnwmodel.Poles_Table.Columns.Item(stringVal).DataType
                                    Case GetType(Boolean)
                                        ' For Boolean columns "0", empty or "no" mean False and
                                        ' any other text means True.
                                        If p = "0" Or p = "" Or p = "no" Then
                                            dr(stringVal) = False
                                        Else
                                            dr(stringVal) = True
                                        End If
                                        ' geometry is stored inverted, so "yes" is saved as False.
                                        If clspnwmodel.Poles_Table.Columns(stringVal).ColumnName = "geometry" Then _
                                            dr(stringVal) = Not dr(stringVal)
                                    Case Else
                                        dr(stringVal) = p
                                End Select

                            End If
                    End Select


                Next
                AddPoleTypeIfNotThere(dr)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the third comma-separated field, e.g. "1.2,3.4,5.6" gives "5.6".
    ''' </summary>
    Private Function Extract1(str1 As String) As String
        Dim lstStr = Split(str1, ",")
        If lstStr.Length > 0 Then
            Return lstStr(2)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Maps the zero-based position within a 32-key pole-type block (as a string key) to a
    ''' Poles_Table column name. Keys 22 to 24 name the limit columns, which Getv6CustomPoles fills
    ''' through Extract1 instead of this lookup.
    ''' </summary>
    Private Function GetTableColumns() As Collection
        Try
            Dim hColumnCollection = New Collection
            hColumnCollection.Add("code", "0")
            hColumnCollection.Add("description", "1")
            hColumnCollection.Add("defLength", "2")
            hColumnCollection.Add("soilType", "3")
            hColumnCollection.Add("defSunk1", "4")
            hColumnCollection.Add("defSunk2", "5")
            hColumnCollection.Add("defSunk3", "6")
            hColumnCollection.Add("defSunk4", "7")
            hColumnCollection.Add("defHeight", "8")
            hColumnCollection.Add("material", "9")
            hColumnCollection.Add("otherDesc", "10")
            hColumnCollection.Add("weightTotal", "11")
            hColumnCollection.Add("widthLong", "12")
            hColumnCollection.Add("widthTrans", "13")
            hColumnCollection.Add("diamTipLong", "14")
            hColumnCollection.Add("diamTipTrans", "15")
            hColumnCollection.Add("diamAvLong", "16")
            hColumnCollection.Add("diamAvTrans", "17")
            hColumnCollection.Add("diamGLLong", "18")
            hColumnCollection.Add("diamGLTrans", "19")
            hColumnCollection.Add("diamButtLong", "20")
            hColumnCollection.Add("diamButtTrans", "21")
            hColumnCollection.Add("limitTorsional", "25")
            hColumnCollection.Add("limitUplift", "26")
            hColumnCollection.Add("limitultimate", "22")
            hColumnCollection.Add("limitdownult", "24")
            hColumnCollection.Add("limitultimatetrans", "23")
            hColumnCollection.Add("remarks", "27")
            hColumnCollection.Add("Favourite", "28")
            hColumnCollection.Add("setName", "29")
            hColumnCollection.Add("maxDevAngle", "30")
            hColumnCollection.Add("geometry", "31")

            Return hColumnCollection
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Hands the row to apiModel, whose result is not used; failures are reported and the next type
    ''' is read.
    ''' </summary>
    Private Sub AddPoleTypeIfNotThere(dr As DataRow)
        Try

            Dim rest = apiModel.AddPoleTypeIfNotThere(dr)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Loads ground points from the "ground" section. Each point is one comma-separated line of at
    ''' least nine fields, and proftype picks how chainage and level are found; the matching gndType
    ''' is set as well.
    ''' </summary>
    Private Sub LoadV6Gnd(opini As iniReader.Inireader)
        Try
            Dim t As String
            Dim st() As String
            ' The general/ground value sets how many numbered lines are read.
            Dim nPts = CType(opini.ReadInteger("general", "ground"), Short)
            Dim gType = CType(opini.ReadInteger("general", "proftype"), Short)
            Dim dr As DataRow

            Dim chainage As Single = 0
            Dim level As Single = 0
            Dim slope As Single = 0

            For pt = 1 To nPts
                t = opini.ReadString("ground", pt)
                st = t.Split(",")

                dr = dt_ground.NewRow
                dr("distance") = st(0)
                dr("slope") = st(1)

                Select Case gType
                    Case 0
                        ' Type 0 treats fields 0 and 1 as distance and slope in degrees and adds
                        ' up rounded offsets, e.g. distance 10 at slope 30 adds 8.66 to chainage
                        ' and 5 to level.
                        chainage += Math.Round(dr("distance") * Cosd(dr("slope")), 2)
                        dr("chainage") = chainage
                        level += Math.Round(dr("distance") * Sind(dr("slope")), 2)
                        dr("level") = level
                        dr("easting") = chainage
                        dr("northing") = 0
                        gndType = 3
                    Case 1
                        ' Type 1 adds the distance straight to chainage and the rounded distance
                        ' times the tangent of the slope to level.
                        chainage += st(0)
                        dr("chainage") = chainage
                        dr("easting") = chainage
                        dr("northing") = 0
                        level += Math.Round(dr("distance") * Tand(dr("slope")), 2)
                        dr("level") = level
                        gndType = 4
                    Case 2
                        ' Type 2 takes chainage, level, easting and northing as absolute values
                        ' from fields 2, 3, 6 and 7.
                        dr("chainage") = st(2)
                        dr("level") = st(3)
                        dr("easting") = st(6)
                        dr("northing") = st(7)
                        gndType = 1
                End Select

                ' Fields 4, 5 and 8 are read for every type, so each line needs at least nine
                ' fields.
                dr("clearance1") = st(4)
                dr("clearance2") = st(5)
                dr("comment") = st(8)
                dt_ground.Rows.Add(dr)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Loads poles from the "poles" section, where each pole takes 22 numbered keys, and adds a
    ''' dt_constr row for each construction on it that ConstrDB knows. For each such construction it
    ''' scans the "ccts" records for a circuit end whose height matches, and records the segment.
    ''' </summary>
    Private Function LoadV6Poles(opini As iniReader.Inireader) As List(Of String)

        Dim pData As String
        Dim strArray() As String
        Dim p As Single
        Dim a As Single
        Dim dr As DataRow
        Dim cnstr As DataRow
        Dim cCount As Short = 0
        Dim acon As aConstr
        Dim cStart, cEnd As Short
        Dim t As String
        Dim k(), arr(), arr1() As String
        Dim p1 As String
        Const cIncrement As Short = 22
        Dim cArray As String()
        Dim lstPoleSegs As New List(Of String)
        Dim blnStayed As Boolean = False
        ' general/poles gives the pole count and general/ccts the number of circuit records
        ' scanned per construction.
        Dim cLength = CType(opini.ReadInteger("general", "poles"), Short)
        Dim numCCTs = CType(opini.ReadInteger("general", "ccts"), Short)

        ' c is the first key of each pole, so pole 3 starts at key 45 (1 + 2 * 22).
        For c = 1 To cLength * cIncrement Step cIncrement
            dr = dt_profpoles.NewRow
            pData = opini.ReadString("poles", CStr(c), "")
            dr.Item("ID") = pData
            p1 = pData
            pData = opini.ReadString("poles", CStr(c + 1), "")
            p = CType(pData, Single)
            dr.Item("Distance") = pData
            pData = opini.ReadString("poles", CStr(c + 2), "")
            dr.Item("HeightAG") = pData
            pData = opini.ReadString("poles", CStr(c + 3), "")
            dr.Item("Length") = pData
            pData = opini.ReadString("poles", CStr(c + 4), "")
            dr.Item("Sunk") = pData
            pData = opini.ReadString("poles", CStr(c + 5), "")
            a = CType(pData, Single)
            ' An easting of 0 is replaced by the distance when the distance is positive.
            If a = 0 And p > 0 Then a = p
            dr.Item("Easting") = a
            pData = opini.ReadString("poles", CStr(c + 6), "")
            If pData.Length = 0 Then
                pData = "0"
            End If
            dr.Item("Northing") = pData
            dr.Item("stayed") = False
            pData = opini.ReadString("poles", CStr(c + 7), "")
            ' "none" is stored as an empty structure.
            If pData = "none" Then pData = ""
            dr.Item("structure") = pData
            pData = opini.ReadString("poles", CStr(c + 11), "")
            ' A blank diam is stored as "0".
            If pData.Trim.Length = 0 Then pData = "0"
            If pData = "0" Then blnStayed = True
            dr.Item("diam") = pData
            dt_profpoles.Rows.Add(dr)
            pData = opini.ReadString("poles", CStr(c + 13), "")
            a = CType(pData, Single)
            ' Offset 13 gives the number of constructions on the pole; only a positive count reads
            ' the lists at offsets 14 and 15.
            If a > 0 Then

                pData = opini.ReadString("poles", CStr(c + 14), "")
                strArray = pData.Split(",")
                pData = opini.ReadString("poles", CStr(c + 15), "")
                ' Codes and attachment heights are parallel comma lists, e.g. "A,B" with
                ' "7.5,6.0".
                cArray = pData.Split(",")
                cEnd = strArray.Length - 1

                For con = 0 To cEnd
                    If clspnwmodel.ConstrDB.Contains(strArray(con)) Then
                        ' cCount runs over all poles without resetting, so each construction gets
                        ' a unique number and a descr such as "A (3)".
                        cCount += 1
                        cnstr = dt_constr.NewRow
                        cnstr.Item("unique") = cCount
                        cnstr.Item("code") = strArray(con)
                        cnstr.Item("attht") = cArray(con)
                        cnstr.Item("pole") = p1
                        cnstr.Item("label") = ""
                        cnstr.Item("descr") = strArray(con) & " (" & cCount.ToString & ")"

                        acon = clspnwmodel.ConstrDB(strArray(con).ToString)
                        cnstr.Item("voltage") = acon.nomVoltLL
                        cnstr.Item("attachht") = acon.attachHt
                        cnstr.Item("attachoutreach") = acon.attachOutreach
                        cStart = 1
                        ' Reusing cEnd here does not change the outer For loop, whose bound VB
                        ' fixes when the loop starts.
                        cEnd = numCCTs

                        For c1 = cStart To cEnd
                            t = opini.ReadString("ccts", CStr(c1), "")
                            If t.Length > 0 Then
                                ' Circuit records are ";"-separated: fields 1 and 3 are the end
                                ' pole IDs, 2 and 4 their heights, 14 the segment, and 27 a comma
                                ' pair of "code:offset" entries for the two ends.
                                k = t.Split(";")
                                If k(27).Length > 0 Then
                                    arr1 = k(27).Split(",")
                                    If k(1) = CStr(p1) Then
                                        arr = arr1(0).Split(":")
                                        If arr(0) = cnstr.Item("code") Then
                                            ' The construction matches when the end height minus
                                            ' the offset is within 0.001 of its attachment height,
                                            ' e.g. height 8.0, offset 0.5 and attht 7.5 match.
                                            If Math.Abs((CType(k(2), Single) - CType(arr(1), Single)) - cnstr.Item("attht")) < 0.001 Then
                                                cnstr.Item("segment") = k(14)
                                                lstPoleSegs.Add(p1 & "$" & k(14) & "$" & cnstr.Item("descr"))
                                            End If
                                        End If
                                    ElseIf k(3) = CStr(p1) Then
                                        arr = arr1(1).Split(":")
                                        If arr(0) = cnstr.Item("code") Then
                                            If Math.Abs((CType(k(4), Single) - CType(arr(1), Single)) - cnstr.Item("attht")) < 0.001 Then
                                                cnstr.Item("segment") = k(14)
                                                lstPoleSegs.Add(p1 & "$" & k(14) & "$" & cnstr.Item("descr"))

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        dt_constr.Rows.Add(cnstr)
                    Else
                        ' A code not in ConstrDB only produces a warning, and no construction row
                        ' is added for it.
                        MsgBox("Construction " & strArray(con) & " is not in the version 7 database." & vbNewLine &
                               "This may cause an error.", vbInformation, "Open version 6 file")
                    End If

                Next

            End If

        Next
        ' Duplicates are dropped, keeping the first occurrence and its order.
        Dim lstPSegsNonDup As New List(Of String)
        For Each lpp As String In lstPoleSegs
            If Not lstPSegsNonDup.Contains(lpp) Then lstPSegsNonDup.Add(lpp)
        Next
        Return lstPSegsNonDup
    End Function

    ''' <summary>
    ''' Registers conductors from the "cond" section, where each conductor takes 18 numbered keys.
    ''' For the second conductor the code is key 19, the name key 20, then mass 26, diameter 27,
    ''' ModElast 28, CSA 29, ExpCoeff 30, CBL 31 and staywire 36.
    ''' </summary>
    Private Sub GetCondFromv6(openini As iniReader.Inireader)
        Try
            Dim strval As String

            Dim cond As CondParameters
            Dim sNumCC = CType(openini.ReadString("general", "cond", "0"), Short)
            If sNumCC <= 0 Then Exit Sub

            For x = 1 To sNumCC

                strval = openini.ReadString("cond", ((x - 1) * 18 + 1).ToString, "")

                ' Only codes missing from CondDB_orig are added, after a message to the user.
                If Not clspnwmodel.CondDB_orig.Contains(strval) Then
                    MsgBox("Adding conductor " & strval & " for use in" & vbCrLf &
                           "this instance of Poles 'n' Wires", MsgBoxStyle.Information, "Open profile project")
                    ' The first object stores values passed through apiModel's conversion
                    ' functions and goes into CondDB.
                    cond = New CondParameters
                    cond.CSA = apiModel.Convin22mm2(CType(openini.ReadString("cond", ((x - 1) * 18 + 11).ToString, ""), Single))
                    cond.ExpCoeff = apiModel.ConvperF2perC(CType(openini.ReadString("cond", ((x - 1) * 18 + 12).ToString, ""), Single))
                    cond.ModElast = apiModel.Convpsi2pa(CType(openini.ReadString("cond", ((x - 1) * 18 + 10).ToString, ""), Single))
                    cond.Mass = apiModel.Convlbsp10002kgpm(CType(openini.ReadString("cond", ((x - 1) * 18 + 8).ToString, ""), Single))
                    cond.InitMass = cond.Mass
                    cond.Diam = apiModel.Convin2mm(CType(openini.ReadString("cond", ((x - 1) * 18 + 9).ToString, ""), Single))
                    cond.InitDiam = cond.Diam
                    cond.CBL = apiModel.Convlbs2kN(CType(openini.ReadString("cond", ((x - 1) * 18 + 13).ToString, ""), Single))
                    cond.Code = strval
                    cond.Name1 = openini.ReadString("cond", ((x - 1) * 18 + 2).ToString, "")
                    cond.Drag = 1
                    ' A non-empty staywire value is copied as text; otherwise it is False.
                    If IsDBNull(openini.ReadString("cond", ((x - 1) * 18 + 18).ToString, "")) OrElse
                    openini.ReadString("cond", ((x - 1) * 18 + 18).ToString, "").ToString.Length > 0 Then
                        cond.Staywire = openini.ReadString("cond", ((x - 1) * 18 + 18).ToString, "")
                    Else
                        cond.Staywire = False
                    End If
                    clspnwmodel.CondDB.Add(cond, strval)
                    ' The second object keeps the raw file values and goes into CondDB_orig, under
                    ' the same code key.
                    cond = New CondParameters
                    cond.CSA = openini.ReadString("cond", ((x - 1) * 18 + 11).ToString, "")
                    cond.ExpCoeff = openini.ReadString("cond", ((x - 1) * 18 + 12).ToString, "")
                    cond.ModElast = openini.ReadString("cond", ((x - 1) * 18 + 10).ToString, "")
                    cond.Mass = openini.ReadString("cond", ((x - 1) * 18 + 8).ToString, "")
                    cond.InitMass = cond.Mass
                    cond.Diam = openini.ReadString("cond", ((x - 1) * 18 + 9).ToString, "")
                    cond.InitDiam = cond.Diam
                    cond.CBL = openini.ReadString("cond", ((x - 1) * 18 + 13).ToString, "")
                    cond.Code = openini.ReadString("cond", ((x - 1) * 18 + 1).ToString, "")
                    cond.Name1 = openini.ReadString("cond", ((x - 1) * 18 + 2).ToString, "")
                    cond.Drag = 1
                    If IsDBNull(openini.ReadString("cond", ((x - 1) * 18 + 18).ToString, "")) OrElse
                    openini.ReadString("cond", ((x - 1) * 18 + 18).ToString, "").ToString.Length > 0 Then
                        cond.Staywire = openini.ReadString("cond", ((x - 1) * 18 + 18).ToString, "")
                    Else
                        cond.Staywire = False
                    End If

                    clspnwmodel.CondDB_orig.Add(cond, strval)
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load Cond")
        End Try

    End Sub

    ''' <summary>
    ''' Adds constructions from the "cons" section to Constructions_table, asking for confirmation
    ''' for each one. Codes already in the table are skipped.
    ''' </summary>
    Private Sub LoadV6Constructions(opini As iniReader.Inireader)
        Dim p As String
        Dim dr As DataRow
        Dim dr1() As DataRow
        Dim numparams As Short = 28
        Dim blnAdded As Boolean = False
        Try
            Dim numcons = CType(opini.ReadInteger("general", "cons"), Short)
            If numcons <= 0 Then Exit Sub
            Dim t = opini.GetSectionKeys("cons")
            ' Each construction takes 28 keys, or 29 when the section's key count is a multiple of
            ' 29.
            If t.Count Mod 29 = 0 Then
                numparams = 29
            End If
            ' With 28 keys per construction, the second one starts at key 29.
            For sctn = 1 To numcons * numparams Step numparams
                p = opini.ReadString("cons", CStr(sctn), "")

                dr1 = clspnwmodel.Constructions_table.Select("code='" & Replace(p, "'", "''") & "'")
                If dr1.Count > 0 Then Continue For

                dr = clspnwmodel.Constructions_table.NewRow
                ' Keys 0 to 11 fill columns 0 to 11, keys 15 to 22 fill columns 12 to 19, and keys
                ' 24 onward fill column 20 onward; keys 12 to 14 and 23 are not copied.
                For value = 0 To 11
                    dr.Item(value) = opini.ReadString("cons", CStr(sctn + value), "")
                Next
                For value = 15 To 22
                    dr.Item(value - 3) = opini.ReadString("cons", CStr(sctn + value), "")
                Next
                For value = 24 To numparams - 1
                    dr.Item(value - 4) = opini.ReadString("cons", CStr(sctn + value), "")
                Next
                ' favourite becomes True only for the text "yes".
                If dr.Item("favourite") = "yes" Then dr.Item("favourite") = True Else dr.Item("favourite") = False
                ' Choosing Cancel skips only this construction; the loop goes on to the next one.
                Select Case MsgBox("Adding construction " & dr.Item("code") & " to the database", MsgBoxStyle.OkCancel, "Open file")
                    Case MsgBoxResult.Ok
                        clspnwmodel.Constructions_table.Rows.Add(dr)
                        blnAdded = True
                    Case Else
                        Continue For
                End Select

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


#Region "Open XML file version 7"


    ''' <summary>
    ''' Opens an XML profile file. It checks the profile_project root, reads the root attributes and
    ''' file info, then sends each child element by its name to table loading or to the pole,
    ''' pole-type, image and segment handlers. It ends by registering unknown conductors and
    ''' blanking invalid references.
    ''' </summary>
    Public Sub OpenXMLex(sFile As String)
        Dim usingBase64 As Boolean
        Dim xmlstr As String = ""

        Dim xmldoc As XmlDocument
        Dim nList As XmlNodeList
        Dim n, NN, TableNode As XmlNode
        Dim drow As DataRow
        Dim dtConv As DataTable

        Dim opini As New iniReader.Inireader(clspnwmodel.CommonInfo("optionsinipath"))
        Try
            ' Rows are cleared but the table schemas stay, so table elements can be loaded into
            ' the existing ds_Prof tables by name.
            ds_Prof.Clear()

            xmldoc = New XmlDocument
            'Load the file into the XML document object
            xmldoc.Load(sFile)

            'Select all nodes that match the root node name to find out how many tables are in the document
            nList = xmldoc.SelectNodes("/profile_project")

            ' A file whose root is not profile_project is rejected before any table is filled.
            If nList.Count <= 0 Then
                MsgBox("That is not a profile file", MsgBoxStyle.Information, "Open profile")
                Exit Sub
            End If
            For Each n In nList

                Try
                    ' A missing ground_type leaves gndType unchanged.
                    gndType = n.Attributes.GetNamedItem("ground_type").Value
                Catch
                End Try

                Try
                    xmlstr = n.Attributes.GetNamedItem("profile_version").Value
                    Dim t1() As String = Split(xmlstr, ".")
                    If (t1(0) > 1) OrElse (t1(0) = 1 AndAlso t1(1) > 1) OrElse (t1(0) = 1 AndAlso t1(1) = 1 AndAlso t1(2) > 0) OrElse
                   (t1(0) = 1 AndAlso t1(1) = 1 AndAlso t1(2) = 0 AndAlso t1(3) > 123) Then
                        usingBase64 = True
                    Else
                        usingBase64 = False
                    End If
                Catch ex As Exception
                    usingBase64 = False
                End Try
                usingBase64 = False
                Try
                    ' A file with no first_saved value resets it to "", so the next save stamps a
                    ' new one.
                    FileFirstSaved = n.Attributes.GetNamedItem("first_saved").Value
                Catch ex As Exception
                    FileFirstSaved = ""
                End Try

                Try
                    Dim strTitle As String = n.Attributes.GetNamedItem("title").Value
                Catch ex As Exception

                End Try
                Dim currentOpt As String
                currentOpt = n.Attributes.GetNamedItem("currentoption").Value
                Dim activeOption = opini.ReadString("misc", "currentoptionsfile", "")
                ' The warning shows only when the file recorded an option set that differs from
                ' the active one.
                If currentOpt <> activeOption And currentOpt.Length > 0 Then
                    MsgBox("This file was saved using option set " & currentOpt & "." & vbNewLine &
                           "You may need to load this option set and reopen the profile file", MsgBoxStyle.Information, "Profile")
                End If
                GetFileInfo(n)
                For Each CC As XmlNode In n.ChildNodes

                    ' Table elements are matched to the ds_Prof table of the same name, as written
                    ' by SaveProfileFileAsXMLDocument.
                    If CC.Name.Contains("Table") Then
                        If Not usingBase64 Then
                            dtConv = ds_Prof.Tables(CC.Name)
                            For Each TableNode In CC.ChildNodes
                                ' Rows.Add() adds an empty row, which is filled field by field
                                ' after it is already in the table.
                                drow = dtConv.Rows.Add()
                                For ncc = 0 To TableNode.ChildNodes.Count - 1
                                    xmlstr = TableNode.ChildNodes.Item(ncc).Name
                                    ' Underscores go back to spaces and "CBL" to "%CBL", e.g.
                                    ' "Max_CBL" becomes "Max %CBL". The conductor table keeps its
                                    ' names, because columns such as CBL_kN have real underscores.
                                    If CC.Name <> CondTableName Then
                                        xmlstr = xmlstr.Replace("_", " ")
                                        xmlstr = xmlstr.Replace("CBL", "%CBL")
                                    End If


                                    'Set the field value and get rid off all those tabs, returns and newline characters
                                    Try
                                        ' Fields naming no column or holding a value that does not
                                        ' convert are skipped one at a time.
                                        drow.Item(xmlstr) = TableNode.ChildNodes.Item(ncc).InnerText

                                    Catch ex As Exception

                                    End Try

                                Next
                            Next
                        End If


                    ElseIf CC.Name.Contains("pole_") Then 'could be external coordinate data or image
                        ProcessXMLpoleInfo(CC)
                    ElseIf CC.Name.Contains("SegLengths") Then
                        ' SegLengths is derived data and is rebuilt by GenerateSegmentData on the
                        ' next save.
                        Continue For
                    ElseIf CC.Name.Contains("poletypes") Then
                        ProcessPoletypesInXML(CC)
                    ElseIf CC.Name.Contains("image_") Then
                        ProcessImagesInXML(CC)
                    ElseIf CC.Name.Contains("ccts") Then
                        ' The first child of a ccts element is its CDATA text, stored with the
                        ' decoded id and keyed by the encoded element name.
                        NN = CC.ChildNodes.Item(0)
                        Dim xmlDataObj As New XMLfilecontents
                        Dim filename = CC.Name
                        filename = DecodeXMLname(filename)
                        xmlDataObj.id = filename
                        xmlDataObj.filecontents = NN.InnerText
                        SegXML.Add(xmlDataObj, CC.Name)
                    End If
                Next

            Next
            xmldoc = Nothing
            If usingBase64 Then
                ReadProfileTablesFast(sFile)
            End If
            ' This runs after all tables are loaded, because it reads Dt_conds.
            CheckForNewConductors()

            CorrectBadData()

            ' SavedFileName is set even if some tables failed to load, since per-table errors are
            ' caught inside.
            SavedFileName = sFile

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' For each conductor in the loaded Dt_conds that CondDB_orig lacks, it adds a converted copy
    ''' to CondDB and a raw copy to CondDB_orig, both keyed by code, in the same way as
    ''' GetCondFromv6.
    ''' </summary>
    Private Sub CheckForNewConductors()
        Dim dr As DataRow
        Dim cond As CondParameters
        Dim strval As String

        Try
            For Each dr In Dt_conds.Rows
                strval = dr.Item("code")
                If Not modDBs.CondDB_orig.Contains(strval) Then
                    MsgBox("Adding conductor " & dr.Item("code") & " for use in" & vbNewLine &
                           "this instance of Poles 'n' Wires", MsgBoxStyle.Information, "Open profile project")
                    cond = New CondParameters
                    cond.CSA = apiModel.Convin22mm2(dr.Item("csa_mm2"))
                    cond.ExpCoeff = apiModel.ConvperF2perC(dr.Item("expcoeff__C"))
                    cond.ModElast = apiModel.Convpsi2pa(dr.Item("modelast_Gpa"))
                    cond.Mass = apiModel.Convlbsp10002kgpm(dr.Item("mass_kg_m"))
                    cond.InitMass = cond.Mass
                    cond.Diam = apiModel.Convin2mm(dr.Item("nomdia_mm"))
                    cond.InitDiam = cond.Diam
                    cond.CBL = apiModel.Convlbs2kN(dr.Item("CBL_kn"))
                    cond.Code = CType(dr.Item("code"), String)
                    cond.Name1 = CType(dr.Item("name1"), String)
                    cond.Drag = 1
                    If Not IsDBNull(dr.Item("staywire")) AndAlso dr.Item("staywire").ToString.Length > 0 Then
                        cond.Staywire = CType(dr.Item("staywire"), String)
                    Else
                        cond.Staywire = False
                    End If
                    modDBs.CondDB.Add(cond, CType(dr.Item("code"), String))
                    cond = New CondParameters
                    cond.CSA = dr.Item("csa_mm2")
                    cond.ExpCoeff = dr.Item("expcoeff__C")
                    cond.ModElast = dr.Item("modelast_Gpa")
                    cond.Mass = dr.Item("mass_kg_m")
                    cond.InitMass = cond.Mass
                    cond.Diam = dr.Item("nomdia_mm")
                    cond.InitDiam = cond.Diam
                    cond.CBL = dr.Item("CBL_kn")
                    cond.Code = CType(dr.Item("code"), String)
                    cond.Name1 = CType(dr.Item("name1"), String)
                    cond.Drag = 1
                    If Not IsDBNull(dr.Item("staywire")) AndAlso dr.Item("staywire").ToString.Length > 0 Then
                        cond.Staywire = CType(dr.Item("staywire"), String)
                    Else
                        cond.Staywire = False
                    End If
                    modDBs.CondDB_orig.Add(cond, cond.Code)

                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub ReadProfileTablesFast(aFile As String)
        Try
            ReadFile(aFile)



        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Streams the file with XmlReader and passes each element to XElementToDataTable as an
    ''' XElement.
    ''' </summary>
    Private Sub ReadFile(sfile As String)
        Try

            Dim reader As XmlReader = XmlReader.Create(sfile)
            Using (reader)
                reader.MoveToContent()
                While reader.Read()
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            ' ReadFrom reads the whole element and leaves the reader after its end
                            ' tag.
                            Dim node = XNode.ReadFrom(reader)
                            XElementToDataTable(node)
                    End Select
                End While
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds one table from an element whose name starts with "Table". The column names come
    ''' from the first row element, the target table is chosen from those names by GetTableName, and
    ''' column types are copied from the ds_Prof table. Rows are then filled and the result replaces
    ''' the table.
    ''' </summary>
    Private Sub XElementToDataTable(x As XElement)

        Dim dt As New DataTable, drnew As DataRow
        Dim strFld As String
        Dim strVal As String
        Dim tblname As String = ""
        Try

            ' Empty elements are ignored.
            If IsNothing(x.FirstNode) OrElse IsNothing(x.Descendants) Then
                Exit Sub
            ElseIf x.Name.ToString.StartsWith("Table") Then
                Dim t = x.Descendants()
                ' The first descendant is the first row element, and its children give the column
                ' names.
                Dim p = (From nm In t Select nm).First
                If IsNothing(p) Then Exit Sub
                For Each ff In p.Descendants
                    dt.Columns.Add(New DataColumn(ff.Name.ToString))
                Next
                tblname = GetTableName(dt)
                If tblname.Trim.Length = 0 Then Exit Sub
                dt.TableName = tblname
                For cn As Short = 0 To dt.Columns.Count - 1
                    ' If a column is not in the ds_Prof table this line throws, and the catch
                    ' leaves that table unchanged.
                    dt.Columns.Item(dt.Columns.Item(cn).ColumnName).DataType = ds_Prof.Tables(tblname).Columns(dt.Columns.Item(cn).ColumnName).DataType
                Next

                ' All row elements share the first row's name, which the save code gives every row
                ' of a table.
                Dim q = x.Descendants(p.Name.ToString)
                Dim r = From nm In q Select nm

                For Each nodeImportRows In r

                    drnew = dt.NewRow 'We create a new row
                    For Each ttvx In nodeImportRows.Descendants()

                        'Extract the values for fields in table
                        strFld = ttvx.Name.ToString
                        strVal = ttvx.Value
                        strVal = System.Text.RegularExpressions.Regex.Replace(strVal, "\t\n\r", "").Trim 'Trimming all other characters
                        'Insert the strvalue into the table's field
                        InsertFieldValue(strVal, drnew, ttvx.Name.ToString, dt)
                    Next

                    'Add the row to the table
                    dt.Rows.Add(drnew)
                Next

                InsertTable(dt, tblname)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Identifies a table from its column names, mostly the third column, e.g. "HeightAG" third
    ''' means the pole table "Table2". The tests run in order, and a table with too few columns
    ''' throws and returns "", which the caller skips.
    ''' </summary>
    Private Function GetTableName(dt22 As DataTable) As String
        Dim strTblName As String = ""

        'Find table name
        Try
            If dt22.Columns(0).ColumnName = "Distance" Then
                strTblName = "Table1"
            ElseIf dt22.Columns(2).ColumnName = "HeightAG" Then
                strTblName = "Table2"
            ElseIf dt22.Columns(2).ColumnName = "NumPoles" Then
                strTblName = "Table3"
            ElseIf dt22.Columns(2).ColumnName = "Name2" Then
                strTblName = "Table4"
            ElseIf dt22.Columns(2).ColumnName = "LeftAttHt" Then
                strTblName = "Table5"
            ElseIf dt22.Columns(2).ColumnName = "id" Then
                strTblName = "Table6"
            ElseIf dt22.Columns(2).ColumnName = "label" Then
                strTblName = "Table7"
            ElseIf dt22.Columns(2).ColumnName = "attht" Then
                strTblName = "Table8"
            ElseIf dt22.Columns(2).ColumnName = "x" Then
                strTblName = "Table9"
            ElseIf dt22.Columns(0).ColumnName = "lpole" Then 'conductors
                strTblName = "Table10"
            ElseIf dt22.Columns(0).ColumnName = "ID" Then 'conductors
                strTblName = "Table11"
            End If

        Catch ex As Exception

        End Try

        'Return table name
        Return strTblName

    End Function

    ''' <summary>
    ''' Sets a field from text by column type. Empty text becomes False for Boolean columns and 0
    ''' for other non-string columns; anything else is assigned as text and converted by the
    ''' DataRow.
    ''' </summary>
    Private Sub InsertFieldValue(val As String, ByRef dr As DataRow, fldname As String, dt As DataTable)
        Try
            Dim fldtype As Type

            'Get datatype of field and re-set the value accordingly
            fldtype = dt.Columns.Item(fldname).DataType

            If fldtype Is GetType(String) Then
                dr.Item(fldname) = val
            ElseIf fldtype Is GetType(Boolean) Then
                If val.Length = 0 Then
                    dr.Item(fldname) = False
                Else
                    dr.Item(fldname) = val
                End If
            Else
                If val.Length = 0 Then
                    dr.Item(fldname) = 0
                Else
                    dr.Item(fldname) = val
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Swaps in a copy of the loaded table under the given name and points the matching module
    ''' variable at it. Any code still holding the old table object then sees a table that is no
    ''' longer in ds_Prof.
    ''' </summary>
    Private Sub InsertTable(dt As DataTable, tblname As String)
        Try
            'Add a backup of the table to the dataset

            ds_Prof.Tables.Remove(tblname)
            Select Case tblname.ToLower
                Case "table1"
                    dt_ground = dt.Copy
                    ds_Prof.Tables.Add(dt_ground)
                Case "table2"
                    dt_profpoles = dt.Copy
                    ds_Prof.Tables.Add(dt_profpoles)
                Case "table3"
                    dt_segments = dt.Copy
                    ds_Prof.Tables.Add(dt_segments)
                Case "table4"
                    Dt_conds = dt.Copy
                    ds_Prof.Tables.Add(Dt_conds)
                Case "table5"
                    Dt_CCTs = dt.Copy
                    ds_Prof.Tables.Add(Dt_CCTs)
                Case "table6"
                    dt_seg_attpt = dt.Copy
                    ds_Prof.Tables.Add(dt_seg_attpt)
                Case "table7"
                    Dt_seg_temps = dt.Copy
                    ds_Prof.Tables.Add(Dt_seg_temps)
                Case "table8"
                    dt_constr = dt.Copy
                    ds_Prof.Tables.Add(dt_constr)
                Case "table9"
                    Dt_remarks = dt.Copy
                    ds_Prof.Tables.Add(Dt_remarks)
                Case "table10"
                    Dt_cctLabels = dt.Copy
                    ds_Prof.Tables.Add(Dt_cctLabels)
                Case "table11"
                    Dt_profobject = dt.Copy
                    ds_Prof.Tables.Add(Dt_profobject)

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a base64 photo from an "image_" element to a temp file and maps its original path to
    ''' that file in collImages, which SetupCDData uses on the next save. When a path is already
    ''' mapped, the earlier file is kept.
    ''' </summary>
    Private Sub ProcessImagesInXML(nn As XmlNode)
        'we have the image name added as child nodes of pole_name stuff
        Dim nodeinner As XmlNode
        Dim imgstr As String = ""
        Dim imageNam As String = ""

        Try
            nodeinner = nn.ChildNodes.Item(0)
            imageNam = nn.Name.Replace("image_", "")
            imageNam = DecodeFilePath(imageNam)
            Dim itemExtension As String = IO.Path.GetExtension(imageNam)
            imgstr = nodeinner.InnerText
            Dim imageBytes() As Byte = Convert.FromBase64String(imgstr)
            ' The original extension is appended so the temp file keeps its image type.
            Dim strTempFile = IO.Path.GetTempFileName & itemExtension
            IO.File.WriteAllBytes(strTempFile, imageBytes)
            If Not collImages.Contains(imageNam) Then collImages.Add(strTempFile, imageNam)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Stores external pole data from a "pole_" element in ExternalTiploads, keyed by the decoded
    ''' id; a repeated id makes the Collection throw, which is reported.
    ''' </summary>
    Private Sub ProcessXMLpoleInfo(nn As XmlNode)
        Try
            Dim nodeinner As XmlNode
            nodeinner = nn.ChildNodes.Item(0)
            Dim xmlObj As New XMLfilecontents
            Dim filename = nn.Name.Replace("pole_", "")
            filename = DecodeXMLname(filename)
            xmlObj.id = filename
            xmlObj.filecontents = nodeinner.InnerText
            ExternalTiploads.Add(xmlObj, filename)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
            System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
            System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Turns each row of a poletypes element into a Poles_Table row and passes it to apiModel,
    ''' which adds types not yet present. Names are mapped back as for tables, empty text gets a
    ''' default by column type (False, 0 or ""), and names that are not Poles_Table columns are
    ''' ignored.
    ''' </summary>
    Private Sub ProcessPoletypesInXML(nn As XmlNode)

        Dim str As String = ""
        Dim dr As DataRow
        Dim value As Object = Nothing
        Try
            For Each xmlLine In nn.ChildNodes
                dr = clspnwmodel.Poles_Table.NewRow

                For jj = 0 To xmlLine.ChildNodes.Count - 1
                    str = xmlLine.ChildNodes(jj).Name
                    str = str.Replace("_", " ")
                    str = str.Replace("CBL", "%CBL")
                    If xmlLine.ChildNodes(jj).InnerText.trim.Length = 0 Then
                        If clspnwmodel.Poles_Table.Columns.Contains(str) Then
                            Dim ftype As Type = clspnwmodel.Poles_Table.Columns(str).DataType
                            If ftype Is GetType(Boolean) Then
                                value = False
                            ElseIf ftype Is GetType(Short) OrElse
                                ftype Is GetType(Integer) OrElse
                                ftype Is GetType(Single) OrElse
                                ftype Is GetType(Double) OrElse
                                ftype Is GetType(Long) Then

                                value = 0

                            Else
                                value = ""
                            End If
                        End If
                    Else
                        value = xmlLine.ChildNodes(jj).InnerText
                    End If

                    If clspnwmodel.Poles_Table.Columns.Contains(str) Then
                        dr(str) = value
                    End If
                Next
                apiModel.AddPoleTypeIfNotThere(dr)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                           System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Each attribute has its own Try, so a missing one skips only its entry, except that Option
    ''' Set is always added, as "" when missing. Remarks have their "$$" marks turned back into line
    ''' breaks.
    ''' </summary>
    Private Sub GetFileInfo(FileNode As XmlNode)
        Dim xmlstr As String
        Try
            FileInfoDict.Clear()
            Try
                xmlstr = FileNode.Attributes.GetNamedItem("created_by").Value
                FileInfoDict.Add("Author", xmlstr)
            Catch ex As Exception
            End Try
            Try
                xmlstr = FileNode.Attributes.GetNamedItem("first_saved").Value
                FileInfoDict.Add("Created", xmlstr)
            Catch ex As Exception
            End Try

            Try
                xmlstr = FileNode.Attributes.GetNamedItem("saved").Value
                FileInfoDict.Add("Last Saved", xmlstr)
            Catch ex As Exception
            End Try

            Try
                xmlstr = FileNode.Attributes.GetNamedItem("currentoption").Value
                FileInfoDict.Add("Option Set", xmlstr)
            Catch ex As Exception
                FileInfoDict.Add("Option Set", "")
            End Try
            Try
                ProjRemarks = FileNode.Attributes.GetNamedItem("remarks").Value.ToString.Replace("$$", vbNewLine)
            Catch ex As Exception
                ProjRemarks = ""
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub


#End Region

#End Region

#Region "Miscellaneous"
    Private Sub CorrectBadData()
        'There have been issues with setting either the structure or the construction string to a non-defined value. (Prior to 1.1.0.595)
        'This fixes it 
        Try
            ' Pole structures are checked against StructuresDB_orig; constructions are checked for
            ' a blank code.
            RemovePoleTypesNotInDB()

            RemoveInvalidConstructions()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
               System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub RemoveInvalidConstructions()

        Try

            Dim drw As DataRow
            ' The loop runs backwards so removing a row does not shift the rows still to be
            ' checked.
            Dim cntr As Short = CType(dt_constr.Rows.Count - 1, Int16)
            For con = cntr To 0 Step -1
                drw = dt_constr.Rows(con)
                If IsDBNull(drw.Item("code")) OrElse
                    drw.Item("code").ToString.Trim.Length <= 0 Then
                    dt_constr.Rows.Remove(drw)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
               System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub RemovePoleTypesNotInDB()

        Try
            For Each drow As DataRow In dt_profpoles.Rows
                ' An unknown structure is blanked, not removed, so the pole itself stays.
                If Not modDBs.StructuresDB_orig.Contains(drow.Item("structure")) Then
                    drow.Item("structure") = ""
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
               System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Trig helpers take degrees, e.g. Tand(45) is 1 and Sind(30) is 0.5; the v6 ground loader uses
    ''' them.
    ''' </summary>
    Private Function Tand(S1 As Single) As Single
        Return CType(Math.Tan(S1 * Math.PI / 180), Single) ' Get tan of angle.
    End Function
    Private Function Sind(S1 As Single) As Single
        Sind = CType(Math.Sin(S1 * Math.PI / 180), Single) ' get sin of angle
    End Function
    Private Function Cosd(S1 As Single) As Single
        Cosd = CType(Math.Cos(S1 * Math.PI / 180), Single) ' get cos of angle.
    End Function

#End Region

    ''' <summary>
    ''' Writes the project synchronously into the zip working folder under its title, zips the
    ''' folder, passes the zip to SendEmail and copies it to the clipboard.
    ''' </summary>
    Public Sub ShareProfile()

        Try


            'get current file path to save to
            Dim zipp As New ZippedFiles
            Dim aFile = ProjTitle & ".pnwx"
            aFile = zipp.DirectoryToUse & "\" & aFile
            ' Written before the zip is made (SaveFile would write it later, on its own thread).
            SaveProfileFileAsXMLDocument().Save(aFile)
            ' licence.dat is deleted from the folder before zipping so it is not packaged;
            ' File.Delete does not throw when the file is absent.
            IO.File.Delete(zipp.DirectoryToUse & "\licence.dat")
            zipp.CreateZipfile()
            SendEmail("", "", "", zipp.ZippedFile)
            zipp.CopyToClipboard()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                                  System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    Public Sub ImportAsharedProfile()

        Try
            Dim filepath As String
            Dim myDialog = New System.Windows.Forms.OpenFileDialog()
            With myDialog
                .Filter = "*.zip|*.zip"
                .CheckFileExists = True
                .ShowDialog()
                filepath = .FileName
            End With
            ' Cancelling the dialog leaves FileName empty, so nothing is unzipped.
            If filepath <> "" Then
                Dim zipp As New ZippedFiles
                Dim rslt = zipp.Unzip(filepath)
                If rslt Then
                    OpenAsharedFile(zipp.DirectoryToUse)
                Else
                    MsgBox("An error occurred unzipping the file", MsgBoxStyle.Information, "Import a shared Profile")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                                  System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub OpenAsharedFile(directoryToUse As String)
        Try
            ' The shared zip holds the project file that ShareProfile saved into it, named after
            ' its title.
            Dim aFile As String = IO.Directory.GetFiles(directoryToUse, "*.pnwx")(0)
            OpenXMLex(aFile)
            ' The title is taken from the file name after OpenXMLex runs, matching the title-based
            ' name that ShareProfile used.
            ProjTitle = IO.Path.GetFileNameWithoutExtension(aFile)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                                 System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
End Module
