' Loads a tipload project from disk into the shared clsTiploadModel. The file extension picks the
' reader: an XML reader for .pnwx and an INI reader for older .pnw files. On the XML path, the
' root tipload_project attributes fill the pole, stay, planting and foundation objects, and "ccts"
' children become dt_Tip rows. Other XML children register custom pole types, write embedded
' images to temp files, parse field data or store raw fragments. The INI path accepts version 6.13
' or later and imports conductors and a custom pole before reading pole details and circuit rows.
' Errors are reported in message boxes and never rethrown, so a failed read can leave the model
' partly filled.
Option Compare Text
Imports iniReader
Imports PnWModel
Imports Structures
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports SagFromField

Public Class clsOpenTiploadFile

    ''' <summary>
    ''' Model object passed to New; every reader method writes its results into it, so New must run
    ''' before any open call.
    ''' </summary>
    Dim tipClassmodel As clsTiploadModel

    ''' <summary>
    ''' Raised right after NewPoleType is set, so a handler reads the new code from that field while
    ''' handling the event.
    ''' </summary>
    Public Event AddNewPoleTypeToCombo()
    ''' <summary>
    ''' Holds the code of the pole type added most recently; each addition overwrites it.
    ''' </summary>
    Public NewPoleType As String

    Public Sub New(ByRef TipClass As clsTiploadModel)
        tipClassmodel = TipClass
    End Sub

    ''' <summary>
    ''' opens old and new tipload files
    ''' </summary>
    Public Sub OpenTiploadFile(ByVal sFilename As String, ByVal Mergeonly As Boolean)
        ' Any extension other than .pnw, including none, keeps progtype 1 and is parsed as XML.
        ' Option Compare Text makes the Select Case case-insensitive, so ".PNW" also takes the INI
        ' path.
        Try

            Dim fname As String = sFilename

            Dim progtype As Int16 = 1 'pnwx
            Select Case System.IO.Path.GetExtension(fname)
                Case ".pnwx" : progtype = 1
                Case ".pnw" : progtype = 2
            End Select

            If fname <> "" Then
                ' Without Mergeonly the existing circuit rows are cleared first. A merge appends
                ' the loaded rows to those already present.
                If Not Mergeonly Then
                    tipClassmodel.dt_Tip.Rows.Clear()
                End If
                Select Case progtype
                    Case 1 'read xml file type
                        ' The file is read fully and closed before parsing, and the text is
                        ' re-encoded as UTF-8 into a memory stream, so the file is not held open
                        ' while the XML is parsed.
                        Dim sr As StreamReader = New StreamReader(fname)
                        Dim xmlstr As String = sr.ReadToEnd()
                        sr.Close()
                        Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(xmlstr)
                        Dim stream As MemoryStream = New MemoryStream(byteArray)

                        Openv7TiploadFile(stream, Mergeonly)
                    Case 2
                        Openv6File(fname, Mergeonly)
                End Select
                ' AcceptChanges marks every loaded row as unchanged, so later RowState checks see
                ' only edits made after loading. It still runs when a reader reported an error,
                ' because the readers catch their own exceptions.
                tipClassmodel.dt_Tip.AcceptChanges()
            End If
        Catch ex As Exception
            ' Only failures outside the readers reach this handler, for example an unreadable
            ' file. The message box is titled with the method name.
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' The stream has to be supplied: with the default Nothing, XmlDocument.Load throws and only
    ''' the error box below appears.
    ''' </summary>
    Public Sub Openv7TiploadFile(Optional ByVal sStream As MemoryStream = Nothing, Optional ByVal Mergeonly As Boolean = False)
        'open v7 tipload file
        Dim l As Short
        ' color, s2 and ccts are declared outside the Try so the catch can report where parsing
        ' stopped. ccts counts the "ccts" elements seen, color is the child index inside the
        ' current circuit, and s2 is the mapped column name.
        Dim color As Short

        Dim drRowTip As DataRow = Nothing
        Dim s2 As String = ""
        Dim ccts As Short = 0


        Try

            Dim xmlDocTipload As XmlDocument = New XmlDocument()
            xmlDocTipload.Load(sStream)

            Dim s1 As String = ""

            ' An absolute path of one step matches only a root element with this name, so the list
            ' holds zero or one node.
            Dim nnTiploadProject As XmlNodeList = xmlDocTipload.SelectNodes("/tipload_project")

            Dim nn1, nn2, nn3 As XmlNode

            Dim xmlFileItem As clsMisc.XMLfilecontents

            Dim m_value As Object = Nothing

            If nnTiploadProject.Count > 0 Then
                For Each nn1 In nnTiploadProject
                    ' LoadDetails runs only on a full open. A merge keeps the current pole, stays,
                    ' planting and foundation and only adds circuits, pole types, images and other
                    ' entries.
                    If Not Mergeonly Then
                        LoadDetails(nn1)
                    End If
                    For Each nn2 In nn1.ChildNodes
                        ' String.Contains is an ordinal substring test that Option Compare Text
                        ' does not affect. The ElseIf order decides ties: a name holding both
                        ' "ccts" and "image" is treated as circuits.
                        If nn2.Name.Contains("ccts") Then 'is a conductor
                            ccts = CShort(ccts + 1)

                            For Each nn3 In nn2.ChildNodes 'childnodes are cct_1, cct_2...
                                ' Every grandchild adds one row, even when none of its fields
                                ' match a column; such a row keeps the column defaults.
                                drRowTip = tipClassmodel.dt_Tip.Rows.Add()

                                For color = 0 To nn3.ChildNodes.Count - 1 ' color is cct attributes: circuit id=1 etc
                                    s1 = nn3.ChildNodes.Item(color).Name
                                    ' XML element names cannot hold spaces or "%", so names are
                                    ' mapped back. For example, an element "Span_Length" looks up
                                    ' column "Span Length", and any "CBL" inside a name becomes
                                    ' "%CBL".
                                    s1 = s1.Replace("_", " ")
                                    s1 = s1.Replace("CBL", "%CBL")
                                    s2 = s1
                                    ' Elements with no matching column are skipped silently.
                                    If tipClassmodel.dt_Tip.Columns.Contains(s1) Then
                                        ' Blank text becomes False for Boolean columns and 0 for
                                        ' Single columns, since the row cannot convert an empty
                                        ' string to those types. Any other column type receives
                                        ' the text as it stands.
                                        If nn3.ChildNodes.Item(color).InnerText.Trim.Length = 0 Then

                                            Select Case tipClassmodel.dt_Tip.Columns(s1).DataType
                                                Case GetType(Boolean) : m_value = False
                                                Case GetType(Single) : m_value = 0
                                                Case Else
                                                    m_value = nn3.ChildNodes.Item(color).InnerText
                                            End Select
                                        Else
                                            m_value = nn3.ChildNodes.Item(color).InnerText
                                        End If
                                        ' The DataRow converts the string to the column type. Text
                                        ' that does not convert throws into the outer catch, which
                                        ' ends the whole load and reports the record and column.
                                        drRowTip(s1) = m_value
                                    End If
                                Next color
                            Next nn3

                        ElseIf nn2.Name.Contains("poletype") Then 'is custom poletype 
                            ' Custom pole definitions are handed to ProcessPoleType, which builds
                            ' rows for the shared Poles_Table rather than dt_Tip.
                            ProcessPoleType(drRowTip, nn2)
                        ElseIf nn2.Name.Contains("image") Then
                            ProcessImagesInXML(nn2)
                        ElseIf nn2.Name.Contains("FieldData") Then
                            ProcessFieldDataInXML(nn2)
                        Else
                            ' Any other child stores its first child's inner text in TipXML, keyed
                            ' by the element name without "cct_". A duplicate key, or a child with
                            ' no children, throws into the outer catch and ends the load.
                            nn3 = nn2.ChildNodes.Item(0)
                            xmlFileItem = Nothing
                            xmlFileItem.ID = nn2.Name.Replace("cct_", "")
                            xmlFileItem.filecontents = nn3.InnerText
                            tipClassmodel.TipXML.Add(xmlFileItem, xmlFileItem.ID, Nothing, Nothing)
                        End If
                    Next nn2

                Next nn1
            Else
                MsgBox("That is not a v7 tipload file", MsgBoxStyle.Information, "Open tipload")
            End If


            xmlDocTipload = Nothing

        Catch ex As Exception
            ' s2 is shown under the label "s1" because s1 itself is reused for every element.
            MsgBox("Error in Load" & vbCrLf & ex.Message & vbCrLf & "record " & ccts & vbCrLf & "column " & _
                   color & vbCrLf & "s1=" & s2, _
                   MsgBoxStyle.Critical, "Load file")
        End Try
    End Sub


    ''' <summary>
    ''' The node's first child carries a JSON string. InsertValues parses it and returns the integer
    ''' used as the key in DictField. Any failure, whether in parsing or in adding, is shown and the
    ''' field object is discarded.
    ''' </summary>
    Private Sub ProcessFieldDataInXML(nn As XmlNode)
        Try
            Dim nnFieldData As XmlNode

            nnFieldData = nn.ChildNodes.Item(0)
            Dim jsonstr = nnFieldData.InnerText

            Dim oFieldData As New SagFromField.SagFromFieldObject
            Dim iDict As Int32
            iDict = oFieldData.InsertValues(jsonstr)

            tipClassmodel.DictField.Add(iDict, oFieldData)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                       Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each child of the poletype node is one pole definition. Its children name Poles_Table
    ''' columns and use the same underscore and CBL mapping as the circuit fields.
    ''' </summary>
    Private Sub ProcessPoleType(dr As DataRow, nn As XmlNode)
        Dim nn3 As XmlNode
        Dim color As Int16
        Dim s1 As String

        Try
            Dim m_value As Object
            For Each nn3 In nn.ChildNodes
                ' NewRow makes a detached row with the table's schema defaults. The row is not
                ' added here; AddPoleTypeIfNotThere_tipload decides whether it is added.
                dr = clspnwmodel.Poles_Table.NewRow()
                For color = 0 To nn3.ChildNodes.Count - 1 ' color is poletype attributes: poletype etc
                    s1 = nn3.ChildNodes.Item(color).Name
                    s1 = s1.Replace("_", " ")
                    s1 = s1.Replace("CBL", "%CBL")
                    If clspnwmodel.Poles_Table.Columns.Contains(s1) Then
                        ' Unlike the circuit reader, this test does not trim, so whitespace-only
                        ' text is assigned as it stands. A truly empty Single value becomes "0" &
                        ' "", that is "0".
                        If nn3.ChildNodes.Item(color).InnerText.Length = 0 Then
                            Select Case clspnwmodel.Poles_Table.Columns(s1).DataType
                                Case GetType(Boolean) : m_value = False
                                Case GetType(Single) : m_value = "0" & nn3.ChildNodes.Item(color).InnerText
                                Case Else
                                    m_value = nn3.ChildNodes.Item(color).InnerText
                            End Select
                        Else
                            m_value = nn3.ChildNodes.Item(color).InnerText
                        End If
                        dr(s1) = m_value
                    End If
                Next color
            Next nn3
            ' The assembled row goes to the API check, which adds it and notifies listeners only
            ' when that code is not yet known.
            AddPoleTypeIfNotThere_tipload(dr)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, _
                   Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' Reads the root attributes into the model in a fixed order. ReadInNumericalAttributes runs
    ''' first, so AveDiam is set before gnddiam falls back to it below. The title, poletype,
    ''' stay1_checked and stay2_checked reads are not individually guarded. If one of them is
    ''' missing, GetNamedItem returns Nothing, the outer catch shows a message, and every later
    ''' attribute is skipped.
    ''' </summary>
    Private Sub LoadDetails(ByVal m_node As XmlNode)
        'loads the data from the xml file into the memory
        Try

            ReadInNumericalAttributes(m_node)

            Dim m_attribute As String
            Dim m_node_attribute As XmlNode

            'check if option set is different 
            Try
                ' The saved option set is compared with the current options file named in the ini
                ' file found at CommonInfo "optionsinipath". Option Compare Text makes the
                ' comparison case-insensitive.
                m_node_attribute = m_node.Attributes("currentoption")
                If Not IsNothing(m_node_attribute) Then
                    m_attribute = m_node.Attributes.GetNamedItem("currentoption").Value
                    Dim oIni As New iniReader.Inireader(CStr(CType(clspnwmodel.CommonInfo, Dictionary(Of String, Object)).Item("optionsinipath")))
                    Dim sCurrentOptions = oIni.ReadString("misc", "currentoptionsfile", "")


                    ' No warning is shown when the model was opened from profile reports or
                    ' profile poles, or when the saved name is empty. The warning is informational
                    ' only, and any failure in this block is ignored so loading continues.
                    If (Not (tipClassmodel.TipReportsFromProfile Or tipClassmodel.OpenedFromProfilePoles)) AndAlso m_attribute <> sCurrentOptions Then
                        If m_attribute.Length > 0 Then
                            MsgBox("The current option set is " & sCurrentOptions & "." & vbCrLf & _
                                   "This file was saved using option set " & m_attribute & "." & vbCrLf & _
                                   "You may need to load this option set and reopen the tipload file.", _
                                   MsgBoxStyle.Information, "Tipload")
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try


            'title
            m_attribute = m_node.Attributes.GetNamedItem("title").Value
            tipClassmodel.TiploadPoleObject.ID = m_attribute

            'poletype attribute - pole dimensions fill them in if an existing poletype
            m_attribute = m_node.Attributes.GetNamedItem("poletype").Value
            ' LookForThePoleType then sets the pole's Round flag from the stored structure and may
            ' raise AddNewPoleTypeToCombo.
            tipClassmodel.TiploadPoleObject.PoleType = m_attribute

            'do not add automatically to udl any more.uses the load button.
            LookForThePoleType(m_attribute)

            ' A missing or unreadable comment is ignored, leaving the previous Comment value in
            ' place.
            Try
                'comment
                m_attribute = m_node.Attributes.GetNamedItem("comment").Value
                tipClassmodel.TiploadPoleObject.Comment = m_attribute
            Catch nullEx As NullReferenceException

            Catch ex As Exception

            End Try
            Try
                'flex
                m_attribute = m_node.Attributes.GetNamedItem("flex").Value
                ' A missing flex attribute gives 0. A non-numeric value raises
                ' InvalidCastException instead, which only the outer catch handles, so the rest of
                ' the attributes are skipped.
                tipClassmodel.TiploadPoleObject.Flex = CSng(m_attribute)
            Catch nullEx As NullReferenceException
                tipClassmodel.TiploadPoleObject.Flex = CSng("0")
            End Try

            m_attribute = m_node.Attributes.GetNamedItem("stay1_checked").Value
            ' CBool parses the attribute text, such as "True" or "False"; other text throws into
            ' the outer catch.
            tipClassmodel.oStay1.Include = CBool(m_attribute)
            Try
                ' GetAttribute already returns "" for a missing attribute, so this catch is a
                ' second guard.
                tipClassmodel.oStay1.Code = GetAttribute(m_node, "stay1_wire")
            Catch ex As Exception
                tipClassmodel.oStay1.Code = ""
            End Try

            m_attribute = m_node.Attributes.GetNamedItem("stay2_checked").Value
            tipClassmodel.oStay2.Include = CBool(m_attribute)
            Try
                tipClassmodel.oStay2.Code = GetAttribute(m_node, "stay2_wire")
            Catch ex As Exception
                tipClassmodel.oStay2.Code = ""
            End Try

            Try
                'ground diameter
                m_attribute = m_node.Attributes.GetNamedItem("gnddiam").Value
                tipClassmodel.TiploadPoleObject.GndDiam = CSng(m_attribute)
            Catch ex As Exception
                ' A missing or non-numeric ground diameter falls back to the average diameter read
                ' earlier by ReadInNumericalAttributes.
                tipClassmodel.TiploadPoleObject.GndDiam = tipClassmodel.TiploadPoleObject.AveDiam
            End Try


            'class
            Try
                m_attribute = m_node.Attributes.GetNamedItem("class").Value
                tipClassmodel.TiploadPoleObject._Class = m_attribute
            Catch ex As Exception
                tipClassmodel.TiploadPoleObject._Class = ""
            End Try

            'planting depth 1
            Try
                ' The planting attributes share one Try. The first missing or invalid attribute
                ' stops the rest of the block; values already read stay set and later ones keep
                ' their earlier values. Missing and cast errors pass silently, while any other
                ' error is shown.
                m_attribute = m_node.Attributes.GetNamedItem("plant_checked").Value
                tipClassmodel.oPlant1.Include = CBool(m_attribute)

                m_attribute = m_node.Attributes.GetNamedItem("plant1").Value
                tipClassmodel.oPlant1.Code = m_attribute

                m_attribute = m_node.Attributes.GetNamedItem("plant_attht").Value
                tipClassmodel.oPlant1.AttachHt = CSng(m_attribute)

                m_attribute = m_node.Attributes.GetNamedItem("plant_dir").Value
                tipClassmodel.oPlant1.Direction = CSng(m_attribute)

                m_attribute = m_node.Attributes.GetNamedItem("plant_fixedload").Value
                tipClassmodel.oPlant1.Load = CSng(m_attribute)

                'planting depth 2
                m_attribute = m_node.Attributes.GetNamedItem("plant_checked2").Value
                tipClassmodel.oPlant2.Include = CBool(m_attribute)

                m_attribute = m_node.Attributes.GetNamedItem("plant2").Value
                tipClassmodel.oPlant2.Code = m_attribute

                m_attribute = m_node.Attributes.GetNamedItem("plant_attht2").Value
                tipClassmodel.oPlant2.AttachHt = CSng(m_attribute)

                m_attribute = m_node.Attributes.GetNamedItem("plant_dir2").Value
                tipClassmodel.oPlant2.Direction = CSng(m_attribute)

            Catch nullEx As NullReferenceException

            Catch invcastEx As InvalidCastException

            Catch ex As Exception

                MsgBox(ex.Message, MsgBoxStyle.Information, "Load file")

            End Try

            ' Foundation values are optional. The first failure silently stops the remaining
            ' foundation fields.
            Try
                'foundation
                m_attribute = m_node.Attributes.GetNamedItem("soiltype").Value
                tipClassmodel.Foundation.SoilType = m_attribute

                m_attribute = m_node.Attributes.GetNamedItem("footdiam").Value
                tipClassmodel.Foundation.FootingDiameter = CSng(m_attribute)

                m_attribute = m_node.Attributes.GetNamedItem("footfactor").Value
                tipClassmodel.Foundation.FootingFactor = CSng(m_attribute)

            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the attribute's text, or "" when the attribute is absent, because .Value on the
    ''' Nothing from GetNamedItem throws and is caught. It is Shared since it uses no instance
    ''' state.
    ''' </summary>
    Private Shared Function GetAttribute(ByVal m_node As XmlNode, ByVal field As String) As String
        'sometimes a field exists in the xml file and sometimes it doesn't (if it's blank). Deal here.
        Try
            Dim s As String = ""
            s = m_node.Attributes.GetNamedItem(field).Value
            Return s
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' GetPoleStructure returns a pair: item1 holds the stored StructParameters and item2 says
    ''' whether the pole type should be offered for adding.
    ''' </summary>
    Private Sub LookForThePoleType(ByVal sAttribute As String)
        'if the pole is missing, ask if you want to add it.
        Try
            Dim sp As New StructParameters
            Dim oTp = DataTablesFunctions.GetPoleStructure(sAttribute, True)
            sp = CType(oTp.item1, StructParameters)

            ' When no structure is found the pole is treated as round; otherwise Round follows the
            ' structure's Geometry flag.
            If IsNothing(sp) Then
                tipClassmodel.TiploadPoleObject.Round = True
            Else
                tipClassmodel.TiploadPoleObject.Round = sp.Geometry
            End If
            If CBool(oTp.item2) Then
                'add pole
                NewPoleType = sp.Code
                ' NewPoleType is set before the event, so listeners can add that code to their
                ' list.
                RaiseEvent AddNewPoleTypeToCombo()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                       Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    Private Sub AddPoleTypeIfNotThere_tipload(ByVal dr As DataRow)
        Try
            ' The API call returns True only when it actually added the row's pole type; only then
            ' is the code published and the event raised.
            If tipClassmodel.api.AddPoleTypeIfNotThere(dr) Then
                'add pole
                NewPoleType = CStr(dr("code"))
                RaiseEvent AddNewPoleTypeToCombo()
            End If
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' The element name carries the image's file path after the "image_" prefix, so it is decoded
    ''' back with DecodeFilePath. Its first child holds the Base64 image data.
    ''' </summary>
    Private Sub ProcessImagesInXML(nn As XmlNode)
        Dim nnImage As XmlNode

        Dim sFilename As String = ""
        Dim contents As String = ""

        Try
            nnImage = nn.ChildNodes.Item(0)
            sFilename = nn.Name.Replace("image_", "")
            sFilename = DecodeFilePath(sFilename)
            ' File is set before decoding, so it changes even when the data later proves invalid.
            ' With several images, the last one processed wins.
            tipClassmodel.TiploadPoleObject.File = sFilename
            Dim extn = Path.GetExtension(sFilename)
            contents = nnImage.InnerText

            ' Invalid Base64 throws FormatException here, which is shown, and no temp file is
            ' written.
            Dim bytes As Byte() = Convert.FromBase64String(contents)

            ' The image is written under a random temporary name with its original extension, such
            ' as x1a2b3c4.d5e.png; no empty placeholder file is made.
            Dim tempfilename = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & extn)
            File.WriteAllBytes(tempfilename, bytes)
            ' collImages maps the original path to its temp file, and the first image for a path
            ' is kept. A duplicate still writes a temp file but is not registered, which also
            ' avoids Collection.Add throwing on a repeated key.
            If Not tipClassmodel.collImages.Contains(sFilename) Then
                tipClassmodel.collImages.Add(tempfilename, sFilename, Nothing, Nothing)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' Sets the pole dimensions and both stays' geometry from root attributes. Each value is read
    ''' on its own through ReadNumericalNode, so one bad attribute does not stop the others.
    ''' </summary>
    Private Sub ReadInNumericalAttributes(ByVal aNode As XmlNode)
        Try

            tipClassmodel.TiploadPoleObject.Length = ReadNumericalNode(aNode, "length")

            tipClassmodel.TiploadPoleObject.Sinking = ReadNumericalNode(aNode, "sink")

            tipClassmodel.TiploadPoleObject.Height = ReadNumericalNode(aNode, "ht")

            tipClassmodel.TiploadPoleObject.AveDiam = ReadNumericalNode(aNode, "diam")

            tipClassmodel.TiploadPoleObject.Orientation = ReadNumericalNode(aNode, "orient")

            tipClassmodel.oStay1.Direction = ReadNumericalNode(aNode, "stay1_dir")
            tipClassmodel.oStay1.AngletoGround = ReadNumericalNode(aNode, "stay1_angle")
            tipClassmodel.oStay1.AttachHt = ReadNumericalNode(aNode, "stay1_att_ht")

            tipClassmodel.oStay2.Direction = ReadNumericalNode(aNode, "stay2_dir")
            tipClassmodel.oStay2.AngletoGround = ReadNumericalNode(aNode, "stay2_angle")
            tipClassmodel.oStay2.AttachHt = ReadNumericalNode(aNode, "stay2_att_ht")


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                  Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' Blank text gives 0, and other text goes through CSng, which uses the current culture's
    ''' decimal separator. When the attribute is missing or the text does not convert, a message
    ''' appears, and because the function then ends without Return it yields 0.
    ''' </summary>
    Private Function ReadNumericalNode(ByVal aNode As XmlNode, ByVal sNode As String) As Single
        Dim m_attribute As String
        Try
            m_attribute = aNode.Attributes.GetNamedItem(sNode).Value
            If m_attribute.Trim.Length > 0 Then
                Return CSng(m_attribute)
            Else
                Return 0
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Reads a version 6 INI project. The [general] section gives the version, the limitstate
    ''' layout and the counts. Circuit records come from [tip] in one of two key layouts chosen by
    ''' limitstate, and stay records fill oStay1 instead of a row.
    ''' </summary>
    Private Sub Openv6File(ByVal sFile As String, ByVal MergeOnly As Boolean)

        Dim val As String
        Dim limit As String
        Dim drRowTip1 As DataRow
        Dim clsP As New clspnwmodel

        Try

            Dim openini As New iniReader.Inireader(sFile)

            ' The saved usetable option decides whether each row's tension comes from the table
            ' value or from %CBL.
            Dim bUseTable As Boolean = CBool(clspnwmodel.GetPnWOpt("profiler", "usetable", False))

            'version
            val = openini.ReadString("general", "version")
            ' For example, "6.13" splits into 6 and 13 and is accepted, "6.9" fails because 9 <
            ' 13, and "7.0" fails on the major number. A version without a dot throws on vers(1)
            ' into the catch, since And evaluates both sides.
            Dim vers As String() = val.Split(".")

            ' A missing limitstate means "no". Option Compare Text makes the later "yes" and "no"
            ' tests case-insensitive.
            limit = openini.ReadString("general", "limitstate", "no")

            If (CShort(vers(0)) = 6 And CShort(vers(1)) >= 13) Then

                ' Conductors and the custom pole are imported before either layout is read, even
                ' when merging. A missing cond count defaults to -1, which adds nothing.
                AddConductorFromv6FileIntoDatabase(openini, CShort(openini.ReadString("general", "cond", "-1")))

                Getv6CustomPoles(openini)

                If limit = "yes" Then

                    If Not MergeOnly Then
                        'Open misc tab
                        tipClassmodel.TiploadPoleObject.ID = openini.ReadString("misc", "1")
                        tipClassmodel.TiploadPoleObject.Height = CSng(openini.ReadString("misc", "3"))
                        tipClassmodel.TiploadPoleObject.Length = CSng(openini.ReadString("misc", "2"))
                        tipClassmodel.TiploadPoleObject.Sinking = CSng(openini.ReadString("misc", "4"))
                        tipClassmodel.TiploadPoleObject.AveDiam = CSng(openini.ReadString("misc", "5"))
                        tipClassmodel.TiploadPoleObject.PoleType = openini.ReadString("misc", "struct")

                    End If


                    ' Key "7" of [misc] gives the record count. In this layout, keys are the
                    ' two-digit record number plus a field name; record 3's attach height, for
                    ' example, is "03Attach Ht". Each stay record overwrites oStay1, so the last
                    ' one wins.
                    Dim crosscnt As Int16 = CShort(openini.ReadString("misc", "7"))
                    For m As Int32 = 1 To crosscnt
                        val = openini.ReadString("tip", Format(m, "00") & "Stay")

                        If val = "Y" Then
                            If Not MergeOnly Then
                                val = openini.ReadString("tip", Format(m, "00") & "Include")
                                If val = "Y" Then
                                    tipClassmodel.oStay1.Include = True
                                Else
                                    tipClassmodel.oStay1.Include = False
                                End If

                                val = openini.ReadString("tip", Format(m, "00") & "Angle")
                                tipClassmodel.oStay1.Direction = CSng(val)
                                val = openini.ReadString("tip", Format(m, "00") & "Num Conductors")
                                tipClassmodel.oStay1.AngletoGround = CSng(val)
                                val = openini.ReadString("tip", Format(m, "00") & "Attach Ht")
                                tipClassmodel.oStay1.AttachHt = CSng(val)
                            End If
                        Else
                            ' Each column is looked up by the record prefix plus the column's own
                            ' name, so this layout relies on dt_Tip column names matching the
                            ' file's field names.
                            drRowTip1 = tipClassmodel.dt_Tip.Rows.Add()
                            For j As Int32 = 0 To tipClassmodel.dt_Tip.Columns.Count - 1
                                val = openini.ReadString("tip", Format(m, "00") & tipClassmodel.dt_Tip.Columns(j).ColumnName)

                                Select Case tipClassmodel.dt_Tip.Columns(j).ColumnName
                                    Case "include" : If val = "Y" Then
                                            drRowTip1.Item(j) = True
                                        Else
                                            drRowTip1.Item(j) = False
                                        End If
                                    ' Ice percentage is always set to 1, whatever the file holds.
                                    Case "iceperc" : drRowTip1.Item(j) = 1
                                    Case "sectlen"
                                        ' A blank or zero section length copies the span length
                                        ' from the same row. This needs the span length column to
                                        ' come before sectlen in dt_Tip, since the value is read
                                        ' from the row being built.
                                        If Trim(val) = "" OrElse CDbl(val) = 0 Then
                                            val = CStr(drRowTip1.Item("span length"))
                                        End If
                                        drRowTip1.Item(j) = val
                                    Case "tenstype"
                                        ' Both tenstype and tensvalue are written together here,
                                        ' and tensvalue is read from a different key depending on
                                        ' bUseTable.
                                        If bUseTable Then
                                            drRowTip1.Item("tenstype") = "Table"
                                            drRowTip1.Item("tensvalue") = openini.ReadString("tip", Format(m, "00") & "Table Value")
                                        Else
                                            drRowTip1.Item("tenstype") = "%CBL"
                                            drRowTip1.Item("tensvalue") = openini.ReadString("tip", Format(m, "00") & "%CBL")
                                        End If
                                    Case Else
                                        ' A value the column cannot accept is ignored, and the
                                        ' column keeps its default.
                                        Try
                                            drRowTip1.Item(j) = val
                                        Catch ex As Exception

                                        End Try
                                End Select
                            Next j
                        End If
                    Next m

                ElseIf limit = "no" Then


                    ' In this layout each record takes 33 consecutive numeric keys, starting from
                    ' record 0. Field offset k of record m is key m*33+k; for example, record 2's
                    ' offset 6 is key "72".
                    If Not MergeOnly Then
                        'Open misc tab
                        tipClassmodel.TiploadPoleObject.ID = openini.ReadString("misc", "1")
                        tipClassmodel.TiploadPoleObject.Height = CSng(openini.ReadString("misc", "3"))
                        tipClassmodel.TiploadPoleObject.Length = CSng(openini.ReadString("misc", "2"))
                        tipClassmodel.TiploadPoleObject.Sinking = CSng(openini.ReadString("misc", "4"))
                        tipClassmodel.TiploadPoleObject.AveDiam = CSng(openini.ReadString("misc", "5"))
                        tipClassmodel.TiploadPoleObject.PoleType = openini.ReadString("misc", "struct")
                    End If

                    Dim crosscnt As Int16 = CShort(openini.ReadString("misc", "7"))

                    ' Maps column names to their offset within a record. Collection keys are
                    ' case-insensitive, so a dt_Tip column named "span length" still finds the
                    ' "Span Length" entry.
                    Dim lookup As New Collection

                    lookup.Add(4, "Circuit ID")
                    lookup.Add(5, "Angle")
                    lookup.Add(7, "Conductor")
                    lookup.Add(8, "Num Conductors")
                    lookup.Add(9, "Attach Ht")
                    lookup.Add(11, "Span Length")
                    lookup.Add(14, "MES")
                    lookup.Add(29, "vertical")

                    For m As Int32 = 0 To crosscnt - 1
                        ' A "Y" at offset 6 marks a stay record, which fills oStay1 (only on a
                        ' full open) instead of adding a row.
                        val = openini.ReadString("tip", (m * 33 + 6).ToString)

                        If val = "Y" Then
                            If Not MergeOnly Then
                                val = openini.ReadString("tip", (m * 33 + 1).ToString)
                                If val = "Y" Then
                                    tipClassmodel.oStay1.Include = True
                                Else
                                    tipClassmodel.oStay1.Include = False
                                End If

                                val = openini.ReadString("tip", (m * 33 + 5).ToString)
                                tipClassmodel.oStay1.Direction = CSng(val)
                                val = openini.ReadString("tip", (m * 33 + 8).ToString)
                                tipClassmodel.oStay1.AngletoGround = CSng(val)
                                val = openini.ReadString("tip", (m * 33 + 9).ToString)
                                tipClassmodel.oStay1.AttachHt = CSng(val)
                            End If
                        Else

                            drRowTip1 = tipClassmodel.dt_Tip.Rows.Add()

                            For j As Int32 = 0 To tipClassmodel.dt_Tip.Columns.Count - 1
                                If lookup.Contains(tipClassmodel.dt_Tip.Columns(j).ColumnName) Then
                                    ' For example, record 1's "Attach Ht" is read from key 1*33+9
                                    ' = 42.
                                    val = openini.ReadString("tip", (m * 33 + lookup.Item(tipClassmodel.dt_Tip.Columns(j).ColumnName)).ToString)
                                    drRowTip1(j) = val
                                Else
                                    Select Case tipClassmodel.dt_Tip.Columns(j).ColumnName
                                        Case "include"
                                            val = openini.ReadString("tip", (m * 33 + 1).ToString)
                                            If val = "Y" Then
                                                drRowTip1(j) = True
                                            Else
                                                drRowTip1(j) = False
                                            End If
                                        Case "iceperc" : drRowTip1(j) = 1
                                        Case "sectlen"
                                            ' The section length always copies the span length
                                            ' already stored in this row, so the span length
                                            ' column must precede sectlen.
                                            drRowTip1(j) = drRowTip1.Item("span length")
                                        Case "tenstype"
                                            ' Table mode reads tensvalue from offset 20, and %CBL
                                            ' mode from offset 18.
                                            If bUseTable Then
                                                drRowTip1.Item("tenstype") = "Table"
                                                drRowTip1.Item("tensvalue") = openini.ReadString("tip", (m * 33 + 20).ToString)
                                            Else
                                                drRowTip1.Item("tenstype") = "%CBL"
                                                drRowTip1.Item("tensvalue") = openini.ReadString("tip", (m * 33 + 18).ToString)
                                            End If

                                    End Select
                                End If
                            Next j
                        End If
                    Next m

                Else
                    ' Reached when limitstate is neither yes nor no.
                    MsgBox("This file cannot be opened", MsgBoxStyle.Information, "Tipload")
                End If
            Else
                MsgBox("This file cannot be opened", MsgBoxStyle.Information, "Tipload")
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' Each conductor takes 18 consecutive keys in [cond]; conductor i's field k is key (i-1)*18+k.
    ''' For example, conductor 2's code is key 19 and its CBL is key 31. Only codes missing from
    ''' CondDB_orig are added. One copy, passed through clsP's conversion functions, goes to CondDB;
    ''' an unconverted copy goes to both CondDB_orig and the tipload model's CondsDB.
    ''' </summary>
    Friend Sub AddConductorFromv6FileIntoDatabase(ByVal openini As iniReader.Inireader, ByVal condcnt As Short)
        Dim sCode As String
        Dim i As Int16
        Dim clsP As New clspnwmodel
        Try
            If condcnt > 0 Then

                For i = 1 To condcnt
                    sCode = openini.ReadString("cond", ((i - 1) * 18 + 1).ToString, "")

                    If Not clspnwmodel.CondDB_orig.Contains(sCode) Then

                        ' One message is shown for each conductor that is added.
                        MsgBox("Adding conductor " & sCode & " for use in" & vbCrLf & _
                                  "this instance of Poles 'n' Wires", MsgBoxStyle.Information, "Open tipload project")


                        Dim cond As New CondParameters

                        ' An empty or non-numeric field makes CSng throw into the catch, which
                        ' stops the remaining conductors.
                        cond.CSA = clsP.Convin22mm2(CSng(openini.ReadString("cond", ((i - 1) * 18 + 11).ToString, "")))
                        cond.ExpCoeff = clsP.ConvperF2perC(CSng(openini.ReadString("cond", ((i - 1) * 18 + 12).ToString, "")))
                        cond.ModElast = clsP.Convpsi2pa(CSng(openini.ReadString("cond", ((i - 1) * 18 + 10).ToString, "")))
                        cond.Mass = clsP.Convlbsp10002kgpm(CSng(openini.ReadString("cond", ((i - 1) * 18 + 8).ToString, "")))
                        cond.InitMass = cond.Mass
                        cond.Diam = clsP.Convin2mm(CSng(openini.ReadString("cond", ((i - 1) * 18 + 9).ToString, "")))
                        cond.InitDiam = cond.Diam
                        cond.CBL = clsP.Convlbs2kN(CSng(openini.ReadString("cond", ((i - 1) * 18 + 13).ToString, "")))
                        cond.Code = sCode
                        cond.Name1 = openini.ReadString("cond", ((i - 1) * 18 + 2).ToString, "")
                        cond.Drag = 1.0!
                        ' A blank stay-wire field means False; otherwise the text is parsed by
                        ' CBool.
                        If Not IsDBNull(openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "")) AndAlso _
                           openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "").ToString.Length > 0 Then
                            cond.Staywire = CBool(openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, ""))
                        Else
                            cond.Staywire = False
                        End If

                        clspnwmodel.CondDB.Add(cond, sCode)

                        ' A separate object is built for the unconverted values, so the copy
                        ' already added to CondDB keeps its converted values.
                        cond = New CondParameters

                        cond.CSA = CSng(openini.ReadString("cond", ((i - 1) * 18 + 11).ToString, ""))
                        cond.ExpCoeff = CSng(openini.ReadString("cond", ((i - 1) * 18 + 12).ToString, ""))
                        cond.ModElast = CSng(openini.ReadString("cond", ((i - 1) * 18 + 10).ToString, ""))
                        cond.Mass = CSng(openini.ReadString("cond", ((i - 1) * 18 + 8).ToString, ""))
                        cond.InitMass = cond.Mass
                        cond.Diam = CSng(openini.ReadString("cond", ((i - 1) * 18 + 9).ToString, ""))
                        cond.InitDiam = cond.Diam
                        cond.CBL = CSng(openini.ReadString("cond", ((i - 1) * 18 + 13).ToString, ""))
                        cond.Code = openini.ReadString("cond", ((i - 1) * 18 + 1).ToString, "")
                        cond.Name1 = openini.ReadString("cond", ((i - 1) * 18 + 2).ToString, "")
                        cond.Drag = 1.0!
                        If Not IsDBNull(openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "")) AndAlso _
                           openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, "").ToString.Length > 0 Then
                            cond.Staywire = CBool(openini.ReadString("cond", ((i - 1) * 18 + 18).ToString, ""))
                        Else
                            cond.Staywire = False
                        End If

                        clspnwmodel.CondDB_orig.Add(cond, sCode)

                        ' CondDB_orig and CondsDB receive the same object under the same code.
                        tipClassmodel.CondsDB.Add(cond, sCode)

                    End If
                Next i
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load Cond")

        End Try
    End Sub

    ''' <summary>
    ''' Builds at most one pole row from every key=value line of the [struc] section and passes it
    ''' to AddPoleTypeIfNotThere_tipload. Nothing happens when the general "struc" count is missing
    ''' or 0.
    ''' </summary>
    Private Sub Getv6CustomPoles(ByVal opini As iniReader.Inireader)
        Try

            Dim s As String
            Dim val As String
            Dim arr3() As String


            Dim crosscnt As Int16 = CShort(opini.ReadString("general", "struc", "0"))

            Dim dict1 = GetTableColumns()

            Dim DRnewrow As DataRow
            If crosscnt > 0 Then
                DRnewrow = clspnwmodel.Poles_Table.NewRow()

                Dim ans() As String = opini.GetSectionKeys("struc")

                For i As Int16 = 0 To ans.Count - 1

                    ' A line without "=" makes arr3(1) throw, and the catch drops the whole custom
                    ' pole. A value containing "=" is cut at its first "=".
                    arr3 = ans(i).Split("=")
                    val = arr3(1)

                    If IsNothing(val) Then
                        val = ""
                    End If
                    Select Case arr3(0)
                        ' The three limit keys keep only the third comma-separated item of their
                        ' value, through Extract1.
                        Case "limitLong" : DRnewrow("limitultimate") = Extract1(val)
                        Case "limitTrans" : DRnewrow("limitultimatetrans") = Extract1(val)
                        Case "limitDownload" : DRnewrow("limitdownult") = Extract1(val)
                        Case Else
                            ' Blank values are skipped, so those columns keep their defaults.
                            If val <> "" Then
                                ' A key missing from GetTableColumns makes the Collection lookup
                                ' throw, which discards the whole row.
                                s = CStr(dict1(arr3(0)))
                                Select Case clspnwmodel.Poles_Table.Columns(s).DataType

                                    Case GetType(Boolean)
                                        ' "0", "no" (in any case) and blank count as False; any
                                        ' other text counts as True.
                                        If val = "0" Or val = "" Or val = "no" Then
                                            DRnewrow(s) = False
                                        Else
                                            DRnewrow(s) = True
                                        End If
                                        ' The geometry column stores the opposite of the file's
                                        ' flag, so a "0" in the file becomes True.
                                        If clspnwmodel.Poles_Table.Columns(s).ColumnName = "geometry" Then
                                            DRnewrow(s) = Not DRnewrow(s)
                                        End If


                                    Case Else : DRnewrow(s) = val
                                End Select
                            End If
                    End Select
                Next i

                AddPoleTypeIfNotThere_tipload(DRnewrow)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' Returns the third comma-separated item, or "0" when there are fewer than three. For example,
    ''' "5,6,7,8" gives "7" and "5,6" gives "0".
    ''' </summary>
    Private Function Extract1(ByVal str1 As String) As String
        Dim arr As String() = Split(str1, ",")
        If arr.Length > 2 Then
            Return CStr(arr(2))
        Else
            Return CStr(0)
        End If
    End Function

    ''' <summary>
    ''' Maps each [struc] key to its Poles_Table column name: the item is the column and the key is
    ''' the file name. Most names are identical, but limitLong, limitDownload and limitTrans map to
    ''' different column names. Collection keys ignore case, so "CODE" also finds "code".
    ''' </summary>
    Private Function GetTableColumns() As Collection
        Try
            Dim mycoll As New Collection
            mycoll.Add("code", "code")
            mycoll.Add("description", "description")
            mycoll.Add("defLength", "defLength")
            mycoll.Add("soilType", "soilType")
            mycoll.Add("defSunk1", "defSunk1")
            mycoll.Add("defSunk2", "defSunk2")
            mycoll.Add("defSunk3", "defSunk3")
            mycoll.Add("defSunk4", "defSunk4")
            mycoll.Add("defHeight", "defHeight")
            mycoll.Add("material", "material")
            mycoll.Add("otherDesc", "otherDesc")
            mycoll.Add("weightTotal", "weightTotal")
            mycoll.Add("widthLong", "widthLong")
            mycoll.Add("widthTrans", "widthTrans")
            mycoll.Add("diamTipLong", "diamTipLong")
            mycoll.Add("diamTipTrans", "diamTipTrans")
            mycoll.Add("diamAvLong", "diamAvLong")
            mycoll.Add("diamAvTrans", "diamAvTrans")
            mycoll.Add("diamGLLong", "diamGLLong")
            mycoll.Add("diamGLTrans", "diamGLTrans")
            mycoll.Add("diamButtLong", "diamButtLong")
            mycoll.Add("diamButtTrans", "diamButtTrans")
            mycoll.Add("limitTorsional", "limitTorsional")
            mycoll.Add("limitUplift", "limitUplift")
            mycoll.Add("limitultimate", "limitLong")
            mycoll.Add("limitdownult", "limitDownload")
            mycoll.Add("limitultimatetrans", "limitTrans")
            mycoll.Add("remarks", "remarks")

            mycoll.Add("Favourite", "Favourite")
            mycoll.Add("setName", "setName")
            mycoll.Add("maxDevAngle", "maxDevAngle")
            mycoll.Add("geometry", "geometry")
            Return mycoll
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
End Class
