' Option Compare Text makes every plain string comparison in this file case-insensitive, such as
' the "Select one" and "Fixed Load" plant codes, the load-case names and the workingSetFilter
' matches. One tip-load project is held here: pole, stays, plant, foundation, conductor rows in
' dt_Tip and field sag data. The calculation is run through the clspnwmodel api and its shared
' members. The constructor copies the api's tip table into dt_Tip, loads conductors and reads the
' active load cases from the options. CalcTiploadForAllCases pushes pole, stay and plant data into
' the api, flattens dt_Tip into collCCTs, then calls ProcessOneLoadCase for each active case. That
' fills dictResults, FullReport, WorstDir and dtKingboltResults. SavetoStream writes the project
' as XML through the shared doc and rootXML fields. Files are opened through clsOpenTiploadFile,
' and dt_Tip event handlers set row defaults, confirm deletes and keep tensionkn in step.
Option Compare Text

Imports Structures.modStructures
Imports PnWModel.Structures1
Imports Structures.modDBs
Imports PnWModel.clsMisc
Imports PnWModel.clspnwmodel
Imports APICommon
Imports Microsoft.VisualBasic.Collection
Imports System.xml
Imports System.IO
Imports pnwmodel
Imports SagFromField
Imports System.Windows.Controls

Public Class clsTiploadModel
    ''' <summary>
    ''' Conductor parameters keyed by conductor code, filled by LoadConds. NewRowAddedToCCTsGrid
    ''' uses item 1 as the fallback default, and UpdateEquivkN looks up CBL here by code.
    ''' </summary>
    Public CondsDB As New Collection
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whatever table is assigned. CreateDB
    ''' replaces it with a copy, and the handlers move to that copy.
    ''' </summary>
    Public WithEvents dt_Tip As New DataTable 'new tips table
    Public Foundation As New FoundationObject
    Dim _PoleType As String
    ''' <summary>
    ''' Working pole data handed to the api. It is refreshed from TiploadPoleObject by
    ''' CopyPoleDetailsIntoPolea before every run.
    ''' </summary>
    Public Polea As New PoleData
    Public TiploadPoleObject As New PoleObject
    Public oStay1 As New StayObject
    Public oStay2 As New StayObject
    Public oPlant1 As New FixedLoad
    Public oPlant2 As New PlantObject
    ''' <summary>
    ''' Each item exposes id and filecontents. SaveExternalCCTdata writes each one as a
    ''' "cct_&lt;id&gt;" CDATA element, reading the collection from index 1.
    ''' </summary>
    Public TipXML As New Collection 'string array to store loading into db 
    Public TipReportsFromProfile As Boolean
    Public OpenedFromProfilePoles As Boolean
    Public LoadsTicked As Int16
    ''' <summary>
    ''' The first index is LoadsTicked, which is 1 for the first active case, so row 0 stays empty.
    ''' At most seven cases exist because ActiveLoadCases comes from seven loading sections. The
    ''' second index is the wind angle, 0 to 359.
    ''' </summary>
    Public FullReport(7, 359) As loadsByWindAngle 'Array used to calculate kingbolts loads
    ''' <summary>
    ''' Indexed by LoadsTicked like FullReport. It holds the worst wind direction returned for each
    ''' case.
    ''' </summary>
    Public WorstDir(7) As Int16 'array used to store direction of loading
    ''' <summary>
    ''' Keyed by load-case name and walked in enumeration order by ProcessOneLoadCase. Two sections
    ''' with the same name make Add throw, and the catch then stops reading the remaining sections.
    ''' </summary>
    Public ActiveLoadCases As New Dictionary(Of String, LoadCase)
    ''' <summary>
    ''' One row per distinct attachment height per load case. It is cleared once per run, so rows
    ''' from all cases accumulate, and every case's result dictionary refers to this same table.
    ''' </summary>
    Public dtKingboltResults As New DataTable
    ''' <summary>
    ''' Cleared and refilled with the case names, in processing order, on each RunThroughLoadCases.
    ''' </summary>
    Public LoadNames As New Collection 'keys for each tipload
    ''' <summary>
    ''' Shared, so the last saved or opened file name is common to every instance.
    ''' </summary>
    Public Shared FileNameLast As String
    ''' <summary>
    ''' Maps an image name to a file path. SaveImage uses it when TiploadPoleObject.File is not
    ''' itself an existing path.
    ''' </summary>
    Public collImages As New Collection

    ''' <summary>
    ''' Keyed by the "unique" value of a conductor row, as written by the SaveFieldData(rw, fld)
    ''' overload.
    ''' </summary>
    Private _dictField As New Dictionary(Of Integer, SagFromField.SagFromFieldObject)

    Private _api As PnWModel.clspnwmodel

    ''' <summary>
    ''' Row cap used by PutDatatableIntoStrings when GlobalProperties.Trialmode is set.
    ''' </summary>
    Const TrialNum As Int16 = 2
    ''' <summary>
    ''' Per-case array of 360 wind-angle results, cleared at the start of each run. SaveArrays adds
    ''' to it.
    ''' </summary>
    Private dictArrays As New Dictionary(Of String, Array)

    Const CR = vbCrLf
    Const CR2 = vbCrLf & vbCrLf

    ''' <summary>
    ''' Flattened conductor rows built by PutDatatableIntoStrings and passed to the api for every
    ''' load case.
    ''' </summary>
    Private collCCTs As Collection
    ''' <summary>
    ''' Receives Me so the file opener can fill this model's fields.
    ''' </summary>
    Friend WithEvents OpenFilesClass As New clsOpenTiploadFile(Me)

    ''' <summary>
    ''' Load-case name mapped to that case's result dictionary. It is cleared at the start of each
    ''' run and exposed through ResultsAll.
    ''' </summary>
    Private dictResults As New Dictionary(Of String, Object)
    Public ReadOnly Property ResultsAll As Dictionary(Of String, Object)
        Get
            Return dictResults
        End Get
    End Property


    Public Property api As PnWModel.clspnwmodel
        Get
            Return _api
        End Get
        Set(value As PnWModel.clspnwmodel)
            _api = value
        End Set
    End Property

    Public Property PoleType As String
        Get
            Return _PoleType
        End Get
        Set(value As String)
            _PoleType = value
        End Set
    End Property
    Dim DTfunctions As New PnWModel.DataTablesFunctions
    ''' <summary>
    ''' Last pole height seen by ChangeHtsEX. Zero means not yet set, so the next call adopts the
    ''' new height without asking.
    ''' </summary>
    Public Property OldHt As Single
    Public Property DictField As Dictionary(Of Integer, SagFromFieldObject)
        Get
            Return _dictField
        End Get
        Set(value As Dictionary(Of Integer, SagFromFieldObject))
            _dictField = value
        End Set
    End Property


    ''' <summary>
    ''' The order matters. api must be set before CreateDB reads _api.TipTable, and LoadConds must
    ''' run before any new row is made, because NewRowAddedToCCTsGrid reads CondsDB(1).
    ''' </summary>
    Sub New(ByRef TheApi As PnWModel.clspnwmodel)
        MyBase.New
        api = TheApi
        InitialiseKingboltResultsTable()
        CreateDB() 'from access file
        LoadConds()
        InitialiseSelectedLoadCases()
        ' Connected last, after the tables exist, so file loading can report new pole types
        ' through NewPoleTypeToAdd.
        AddHandler OpenFilesClass.AddNewPoleTypeToCombo, AddressOf _AddNewPoleTypeToCombo
    End Sub
    Public NewPoleType As String
    Public Event NewPoleTypeToAdd()
    ''' <summary>
    ''' Copies the opener's NewPoleType into this class before raising NewPoleTypeToAdd, so
    ''' listeners can read NewPoleType from here.
    ''' </summary>
    Private Sub _AddNewPoleTypeToCombo()
        Try
            NewPoleType = OpenFilesClass.NewPoleType
            RaiseEvent NewPoleTypeToAdd()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds ActiveLoadCases from the sections loading1 to loading7 of the options. A section is
    ''' included only if it has a non-empty name and its selected flag is true.
    ''' </summary>
    Private Sub InitialiseSelectedLoadCases()
        'get each loadcases in the loading.ini, and see if selected (type,include, srf)
        'ActiveLoadCases
        Try
            Dim arrLoads() As String = {"loading1", "loading2", "loading3", "loading4", "loading5", "loading6", "loading7"}
            Dim sName As String
            Try
                ActiveLoadCases.Clear()
            Catch ex As Exception
            End Try

            For Each sLoad In arrLoads
                sName = PnWModel.clspnwmodel.GetPnWOpt(sLoad, "name", "")
                ' The selected flag defaults to "-1", which CBool reads as True. For example,
                ' loading3 with name "Wind" and no selected or srf entry is included with a
                ' strength reduction factor of 1.
                If sName.Length > 0 And CBool(PnWModel.clspnwmodel.GetPnWOpt(sLoad, "selected", "-1")) Then
                    Dim lCase As LoadCase = New LoadCase
                    lCase.Include = True
                    lCase.ID = sName
                    lCase.StrengthReductionFactor = PnWModel.clspnwmodel.GetPnWOpt(sLoad, "srf", "1")
                    ' The section name is kept so TiploadFor1loadcase and the strengthclass lookup
                    ' can read this case's factors later.
                    lCase.LoadingInIni = sLoad
                    ActiveLoadCases.Add(lCase.ID, lCase)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    Private Sub dtTip_Column_Changing(sender As Object, e As System.Data.DataColumnChangeEventArgs)

        Try
            Debug.Print("Column_Changing Event: name=; Column={0}; proposed name={1}", _
            e.Column.ColumnName, e.ProposedValue)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Returns at once if the columns already exist, so calling it again never duplicates columns.
    ''' </summary>
    Private Sub InitialiseKingboltResultsTable()
        Try
            If dtKingboltResults.Columns.Count > 0 Then Exit Sub
            With dtKingboltResults
                .Columns.Add(New DataColumn("poleID", GetType(String)))
                .Columns.Add(New DataColumn("attht", GetType(Single)))
                .Columns.Add(New DataColumn("load", GetType(Single)))
                .Columns.Add(New DataColumn("direction", GetType(Single)))
                .Columns.Add(New DataColumn("loadname", GetType(String)))
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    Function LoadConds() As Boolean
        'populate the combo with the condcodes
        'From Access 
        Try
            CondsDB = DTfunctions.ExtractCondsInfoFromCollection
            Return True
        Catch ex As Exception
            LoadConds = False
            MsgBox("Error on Loadconds" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' For each row of the shared poles table, reads the structure parameters into a fresh
    ''' StructParameters.
    ''' </summary>
    Private Sub GEtPolesDB()
        If clspnwmodel.PolesTableExists Then
            Dim dr As DataRow
            Dim Tmp As StructParameters
            For Each dr In clspnwmodel.Poles_Table.Rows
                Tmp = New StructParameters
                With Tmp
                    .code = dr("code")
                    .defHeight = dr("defheight")
                    .defLength = dr("deflength")
                    .defSunk1 = dr("defsunk1")
                    .diamAvLong = dr("diamavlong")
                    .geometry = dr("geometry")
                    ' diamavtrans is read only when geometry is False.
                    If Not .geometry Then
                        .diamAvTrans = dr("diamavtrans")
                    End If
                End With
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds dt_Tip as a copy of the api's tip table, so grid edits do not touch the api's own
    ''' table. The copy gets the extra "std tens" column.
    ''' </summary>
    Private Sub CreateDB()
        'from the accessdb, put the table into the datatable dt_tip
        'add the column std tens: datatype single
        Try
            dt_Tip = New DataTable
            dt_Tip = _api.TipTable.Copy

            dt_Tip.Columns.Add("std tens", GetType(Single))
            dt_Tip.TableName = "dttip"

            If clspnwmodel.StressStrain Then
                ' In stress-strain mode, a row whose circuit id is already present is refused with
                ' an exception.
                dt_Tip.Columns("circuit id").Unique = True
            End If
        Catch ex As Exception
            MsgBox("Error:" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Error creating datatable")
        End Try
    End Sub

    ''' <summary>
    ''' Shifts every conductor attachment height by sDiff when the pole height changes and
    ''' conductors exist. The caller supplies sDiff; it is not worked out from the two heights here.
    ''' </summary>
    Public Sub ChangeHtsEX(ByVal sDiff As Single, ByVal PoleHt As Single)
        If OldHt = 0 Then OldHt = PoleHt
        If ThereAreCCTS Then
            If PoleHt <> OldHt Then
                'ask if want to change
                Dim result As MsgBoxResult
                ' Only a Yes changes the rows. For example, with OldHt 10, PoleHt 11 and sDiff 1,
                ' a row at 9.85 becomes 10.85.
                result = MsgBox("Do you want to change conductor attachment heights?", MsgBoxStyle.YesNo, "Heights")
                Select Case result
                    Case MsgBoxResult.No
                        'just do nothing and carry on
                    Case MsgBoxResult.Yes
                        Dim aRow As DataRow
                        For Each aRow In dt_Tip.Rows
                            With aRow
                                .BeginEdit()
                                .Item("attach ht") = Math.Round(.Item("attach ht") + sDiff, 3)
                                .EndEdit()
                            End With
                        Next
                End Select
            End If
        End If
        ' Updated whatever the answer, so a No is not asked again for the same height.
        OldHt = PoleHt
    End Sub

    ''' <summary>
    ''' Shared by SavetoStream and all its Save helpers. The helpers must run only after
    ''' SavetoStream has created these.
    ''' </summary>
    Dim doc As XmlDocument
    Dim rootXML As XmlElement

    ''' <summary>
    ''' Builds the project XML in memory. Root attributes and pole info come first, then the pole
    ''' type, conductor rows, external conductor data, the image and the field data, and the root is
    ''' attached to the document last. If any exception escapes, the function returns Nothing, which
    ''' SaveProjectToXML checks.
    ''' </summary>
    Function SavetoStream() As MemoryStream
        Try

            doc = New XmlDocument
            rootXML = doc.CreateElement("tipload_project")
            rootXML.SetAttribute("saved", Now)
            rootXML.SetAttribute("serial", clsGlobalProperties.LicenceFileValues("serial"))

            Dim d As String
            ' An untitled project prompts for a title. A cancelled InputBox returns an empty
            ' string, so the title stays empty.
            If TiploadPoleObject.ID = "" Then
                d = InputBox("Enter a Title for this project", "Title")
                TiploadPoleObject.ID = d
            End If

            SavePoleInfo()
            SavePoleTypeToRootXML(doc, rootXML)

            Dim element9 As XmlElement
            ' Conductor rows go under one "ccts" element built by SaveCCTinfo.
            element9 = SaveCCTinfo()
            rootXML.AppendChild(element9)

            Dim nodeCDATA As XmlCDataSection = Nothing
            SaveExternalCCTdata()
            SaveImage()

            SaveFieldData()

            Dim e As XmlNode

            e = doc.AppendChild(rootXML)

            Dim resultStream As MemoryStream = New MemoryStream()

            doc.Save(resultStream)
            Return resultStream

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Adds the pole type element only when modCommonFunctions.SavePoleTypeData returns one.
    ''' </summary>
    Private Sub SavePoleTypeToRootXML(doc1 As XmlDocument, _rootXML As XmlElement)
        Dim element As XmlElement

        element = doc1.CreateElement("poletype")
        element = modCommonFunctions.SavePoleTypeData(PoleType, element, doc1)
        If Not IsNothing(element) Then _rootXML.AppendChild(element)
    End Sub

    ''' <summary>
    ''' Writes each field-data entry as FieldData1, FieldData2 and so on, in dictionary order. Each
    ''' holds a CDATA string of the row key, a semicolon, then the object's Values.
    ''' </summary>
    Private Sub SaveFieldData()
        Dim nodeCDATA As XmlCDataSection = Nothing
        Dim element As XmlElement
        Dim nElem As Int16
        Try
            If DictField.Count > 0 Then
                Dim fldobj As SagFromFieldObject
                nElem = 0
                For Each pair As KeyValuePair(Of Integer, SagFromField.SagFromFieldObject) In DictField
                    fldobj = pair.Value
                    nElem += 1
                    element = doc.CreateElement("FieldData" & nElem.ToString)
                    nodeCDATA = doc.CreateCDataSection(pair.Key.ToString & ";" & fldobj.Values)
                    element.AppendChild(nodeCDATA)
                    rootXML.AppendChild(element)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                        Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                        System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Embeds the pole image as Base64 CDATA. If File is an existing path, the file is read
    ''' directly and named by that path. Otherwise the name is looked up in collImages to find the
    ''' path. A name missing from collImages throws, and the catch skips the image while the save
    ''' carries on.
    ''' </summary>
    Private Sub SaveImage()
        Try

            Dim sPath As String = TiploadPoleObject.File
            Dim element As XmlElement
            If Not IsDBNull(sPath) Then
                If sPath.Trim.Length > 0 Then
                    Dim sFilePath As String
                    Dim sPaddr As String
                    Dim sFilename As String
                    If File.Exists(sPath) Then
                        sPaddr = sPath
                        sFilename = sPaddr
                    Else
                        sPaddr = collImages(sPath)
                        sFilename = sPath
                    End If
                    Dim T() As Byte = System.IO.File.ReadAllBytes(sPaddr)
                    Dim output As String = Convert.ToBase64String(T)
                    Dim nodeCDATA As XmlCDataSection = doc.CreateCDataSection(output)

                    ' The element name is "image_" followed by the file name as encoded by
                    ' Structures.modFunctions.EncodeFilePath.
                    sFilePath = "image_" & Structures.modFunctions.EncodeFilePath(sFilename)
                    element = doc.CreateElement(sFilePath)

                    element.AppendChild(nodeCDATA)
                    rootXML.AppendChild(element)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                   System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' A VB Collection counts from 1, hence the loop from 1 to Count.
    ''' </summary>
    Private Sub SaveExternalCCTdata()
        Try        ' save cct data 
            Dim nodeCDATA As XmlCDataSection = Nothing
            Dim element As XmlElement
            Dim sData As String

            Dim i As Int16
            For i = 1 To TipXML.Count
                element = doc.createElement("cct_" & TipXML(i).id.ToString)
                sData = TipXML(i).filecontents.ToString
                nodeCDATA = doc.CreateCDataSection(sData)
                element.appendChild(nodeCDATA)
                rootXML.AppendChild(element)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, _
                  Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & _
                  System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only rows with a non-empty angle are saved. A DBNull angle turns into "" through ToString,
    ''' which matches the rows that PutDatatableIntoStrings sends to the calculation.
    ''' </summary>
    Private Function SaveCCTinfo() As XmlElement

        Try

            Dim theCCTSroot As XmlElement = doc.CreateElement("ccts")
            For Each aDR As DataRow In dt_Tip.Rows
                If aDR.Item("angle").ToString <> "" Then
                    theCCTSroot.AppendChild(InsertDRintoXML(aDR, dt_Tip, doc, "cct"))

                End If
            Next

            Return theCCTSroot

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, _
             Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & _
             System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Stores the pole, stays, plant, foundation and version values as attributes on the root
    ''' element. Each value reaches SaveElem as a string by implicit conversion.
    ''' </summary>
    Private Sub SavePoleInfo()

        Try
            ' The current options file name is read from the ini at CommonInfo("optionsinipath")
            ' and saved with the project.
            Dim iniOpt As New iniReader.Inireader(CommonInfo("optionsinipath"))
            Dim currentoptionsfile As String = iniOpt.ReadString("misc", "currentoptionsfile", "")


            SaveElem(rootXML, "currentoption", currentoptionsfile)

            SaveElem(rootXML, "title", TiploadPoleObject.ID)
            SaveElem(rootXML, "flex", TiploadPoleObject.Flex)
            SaveElem(rootXML, "ht", TiploadPoleObject.Height)
            SaveElem(rootXML, "length", TiploadPoleObject.Length)
            SaveElem(rootXML, "sink", TiploadPoleObject.Sinking)
            SaveElem(rootXML, "diam", TiploadPoleObject.AveDiam)
            SaveElem(rootXML, "poletype", TiploadPoleObject.PoleType)
            SaveElem(rootXML, "orient", TiploadPoleObject.Orientation)
            SaveElem(rootXML, "comment", TiploadPoleObject.Comment)


            SaveElem(rootXML, "filename", TiploadPoleObject.File)

            SaveElem(rootXML, "stay1_dir", oStay1.Direction)
            SaveElem(rootXML, "stay1_angle", oStay1.AngletoGround)
            SaveElem(rootXML, "stay1_att_ht", oStay1.AttachHt)
            SaveElem(rootXML, "stay1_checked", oStay1.Include)
            SaveElem(rootXML, "stay1_wire", oStay1.Code)
            SaveElem(rootXML, "stay2_dir", oStay2.Direction)
            SaveElem(rootXML, "stay2_angle", oStay2.AngletoGround)
            SaveElem(rootXML, "stay2_att_ht", oStay2.AttachHt)
            SaveElem(rootXML, "stay2_checked", oStay2.Include)
            SaveElem(rootXML, "stay2_wire", oStay2.Code)

            'plant 1

            SaveElem(rootXML, "plant_checked", oPlant1.Include)
            SaveElem(rootXML, "plant1", oPlant1.Code)
            SaveElem(rootXML, "plant_attht", oPlant1.AttachHt)
            SaveElem(rootXML, "plant_dir", oPlant1.Direction)
            SaveElem(rootXML, "plant_fixedload", oPlant1.Load)

            'plant 2
            SaveElem(rootXML, "plant_checked2", oPlant2.Include)
            SaveElem(rootXML, "plant2", oPlant2.Code)
            SaveElem(rootXML, "plant_attht2", oPlant2.AttachHt)
            SaveElem(rootXML, "plant_dir2", oPlant2.Direction)

            'soil
            SaveElem(rootXML, "version", CommonInfo("version_full"))
            SaveElem(rootXML, "tipload_version", Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
            SaveElem(rootXML, "soiltype", Foundation.SoilType)
            SaveElem(rootXML, "footdiam", Foundation.FootingDiameter)
            SaveElem(rootXML, "footfactor", Foundation.FootingFactor)
            SaveElem(rootXML, "gnddiam", TiploadPoleObject.GndDiam)
            SaveElem(rootXML, "class", TiploadPoleObject._Class)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                        Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                        System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty filter is passed as the first list item to DTfunctions.GetListOfStays, which
    ''' returns the list used.
    ''' </summary>
    Function GetListOfStays(ByVal workingSetFilter As String) As List(Of String)
        Dim li As New List(Of String)

        If workingSetFilter <> "" Then
            li.Add(workingSetFilter)
        End If
        li = DTfunctions.GetListOfStays(li)
        Return li
    End Function
    ''' <summary>
    ''' Same pattern as GetListOfStays, but for plant.
    ''' </summary>
    Function GetListOfPlant(ByVal workingSetFilter As String) As List(Of String)
        Dim li As New List(Of String)

        If workingSetFilter <> "" Then
            li.Add(workingSetFilter)
        End If
        li = DTfunctions.GetListOfPlant(li)
        Return li
    End Function
    ''' <summary>
    ''' Lists pole codes that pass the filter. With no filter, every code passes; otherwise a code
    ''' passes if it is in the matching set or was added from temp. With a filter, temp entries of
    ''' that set are appended unless the code is already listed, ignoring case. For example, filter
    ''' "A" with X(set A) and Y(set B, added from temp) gives X and Y, and a temp "x" in set A is
    ''' skipped. On an exception it returns Nothing.
    ''' </summary>
    Function GetListOfPoleTypes(ByVal workingSetFilter As String) As List(Of String)

        Dim result As New List(Of String)
        Dim Tmp As StructParameters

        Try
            For Each Tmp In clspnwmodel.StructuresDB
                If workingSetFilter = "" Or Tmp.setName = workingSetFilter Or Tmp.AddedFromTemp Then
                    result.Add(Tmp.code)
                End If
            Next

            If workingSetFilter <> "" Then
                For Each Tmp In StructuresDB_temp
                    If (Tmp.setName = workingSetFilter) Then
                        If Not result.Contains(Tmp.code, StringComparer.OrdinalIgnoreCase) Then
                            result.Add(Tmp.code)
                        End If
                    End If
                Next
            End If

            Return result

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function
    ''' <summary>
    ''' Writes one key as an attribute of root. A second call with the same key replaces the earlier
    ''' value.
    ''' </summary>
    Private Sub SaveElem(ByVal root As XmlElement, ByVal key As String, ByVal value As String)
        Dim sValue As String

        If IsNothing(value) OrElse value.Length = 0 Then
            sValue = "0"
        Else
            sValue = value
        End If

        root.SetAttribute(key, value)

    End Sub

    ''' <summary>
    ''' With no file name, nothing is written. AcceptChanges still runs and FileNameLast becomes
    ''' empty.
    ''' </summary>
    Sub SaveProjectToXML(Optional aFilename As String = "")
        Try
            Dim sFile As String = aFilename
            If sFile <> "" Then
                Dim resultStream As MemoryStream = New MemoryStream()
                resultStream = SavetoStream()
                If resultStream Is Nothing Then Exit Sub
                APICommon.clsAPICommon.SaveAstreamToAfile(sFile, resultStream)
            End If
            ' AcceptChanges marks every row as unchanged, which is why dt_Tip_RowDeleted can
            ' restore saved rows with RejectChanges.
            dt_Tip.AcceptChanges()
            FileNameLast = sFile
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the api's shared state for one full run, then calls RunThroughLoadCases. It returns
    ''' that method's HTML-style summary text and dictResults, or Nothing if an exception is caught
    ''' here.
    ''' </summary>
    Function CalcTiploadForAllCases() As (String, Dictionary(Of String, Object))
        Try
            Dim i1stay As Short
            Dim iStay As Short = 0
            Dim collAllCCTs As New Collection
            Dim numCCts As Int16
            collAllCCTs = New Collection
            ' Per-run results are reset. dtKingboltResults is cleared only here, so it gathers
            ' rows from all load cases of this run.
            dictArrays.Clear()
            dtKingboltResults.Clear()
            dictResults.Clear()
            ' When the srf option is on, the srftype value indexes the api's SRF list. Otherwise
            ' SRF is set to an empty string.
            If GetPnWOpt("tiploads", "srf") Then
                Dim aa As Array = _api.GetSRF_list

                _api.SRF = aa(GetPnWOpt("tiploads", "srftype"))
            Else
                _api.SRF = ""
            End If

            i1stay = 0

            ' This must come before the plant set-up, because the plant offsets read
            ' Polea.PoleDiamAtHt.
            CopyPoleDetailsIntoPolea()

            ' An unticked stay only has its attachment height reset to 0. Its other stay values
            ' stay as they were.
            _api.Stay1_attht = 0
            If oStay1.Include Then
                iStay += 1
                _api.Stay1_attht = oStay1.AttachHt
                _api.Stay1_angle = oStay1.AngletoGround
                _api.Stay1_dir = oStay1.Direction
                _api.Stay1Code = oStay1.Code
            End If

            _api.Stay2_attht = 0
            If oStay2.Include Then
                iStay += 1
                _api.Stay2_attht = oStay2.AttachHt
                _api.Stay2_angle = oStay2.AngletoGround
                _api.Stay2_dir = oStay2.Direction
                _api.Stay2Code = oStay2.Code
            End If
            _api.FoundationStrength = Foundation.Strength

            ' collCCTs must be built before RunThroughLoadCases, because every load case passes it
            ' to the api.
            numCCts = PutDatatableIntoStrings()

            Dim plantoffset As Single
            Dim Plant As Structures.modStructures.aPlant
            ' A plant code of "Select one" counts as no plant. A "Fixed Load" code uses a blank
            ' plant with offset 0 and the entered load.
            If oPlant1.Include AndAlso oPlant1.Code <> "Select one" Then
                If oPlant1.Code = "Fixed Load" Then
                    clspnwmodel.Plant1FixedLoad = oPlant1.Load
                    clspnwmodel.Plant = New Structures.modStructures.aPlant
                    clspnwmodel.Plant.Offset = 0

                Else
                    clspnwmodel.Plant1FixedLoad = 0
                    Plant = clspnwmodel.PlantDB.Item(oPlant1.Code)
                    clspnwmodel.Plant = Plant
                    ' The plant's offset is increased by half the pole diameter at its attachment
                    ' height. For example, a diameter of 0.3 adds 0.15.
                    plantoffset = Polea.PoleDiamAtHt(oPlant1.AttachHt) / 2
                    clspnwmodel.Plant.Offset = clspnwmodel.Plant.Offset + plantoffset
                End If

                clspnwmodel.PlantAttHt = oPlant1.AttachHt
                clspnwmodel.PlantDir = oPlant1.Direction
                clspnwmodel.Plant1Include = True
            Else
                'clean up
                clspnwmodel.Plant = New Structures.modStructures.aPlant
                clspnwmodel.Plant1Include = False
                clspnwmodel.Plant1FixedLoad = 0
            End If

            ' The second plant has no fixed-load option; its code is always looked up in PlantDB.
            If oPlant2.Include AndAlso oPlant2.Code <> "Select one" Then
                Plant = clspnwmodel.PlantDB.Item(oPlant2.Code)
                clspnwmodel.Plant2 = Plant
                clspnwmodel.PlantAttHt2 = oPlant2.AttachHt
                clspnwmodel.PlantDir2 = oPlant2.Direction

                plantoffset = Polea.PoleDiamAtHt(oPlant2.AttachHt) / 2
                clspnwmodel.Plant2.Offset = clspnwmodel.Plant2.Offset + plantoffset
                clspnwmodel.Plant2Include = True
            Else
                'clean up
                clspnwmodel.Plant2 = New Structures.modStructures.aPlant
                clspnwmodel.Plant2Include = False
            End If

            'now run through options from loads menu


            _api.NumStays = iStay
            dictResults.Clear()

            Return RunThroughLoadCases()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Copies the editable pole values into Polea, the object that TiploadFor1loadcase hands to the
    ''' api.
    ''' </summary>
    Private Sub CopyPoleDetailsIntoPolea()

        With Polea
            .ID = TiploadPoleObject.ID
            .HtAG = TiploadPoleObject.Height
            .AveDiam = TiploadPoleObject.AveDiam
            .Length = TiploadPoleObject.Length
            .Sinking = TiploadPoleObject.Sinking
            .Type = TiploadPoleObject.PoleType
            .Orient = TiploadPoleObject.Orientation
            .Round = TiploadPoleObject.Round
            .WidthSideAve = TiploadPoleObject.Side
            .WidthFaceAve = TiploadPoleObject.Face
            .Flex = TiploadPoleObject.Flex
            .GndDiam = TiploadPoleObject.GndDiam
            ._Class = TiploadPoleObject._Class
        End With
    End Sub
    ''' <summary>
    ''' Flattens the rows that have an angle into collCCTs, keyed "NN_column" with NN numbered from
    ''' 01, and adds "rowcount". For example, rows 0 and 2 with angles and row 1 without give keys
    ''' "01_angle" and "02_angle" and a rowcount of 2. In trial mode, only the first two rows are
    ''' scanned, blank rows included. On an exception it returns 0.
    ''' </summary>
    Private Function PutDatatableIntoStrings() As Int16
        Dim numConds As Short
        Dim j1 As Short
        Dim i1 As Short
        Dim r As Int16 = 0
        Try
            collCCTs = New Collection
            If PnWModel.GlobalProperties.Trialmode AndAlso dt_Tip.Rows.Count > TrialNum Then
                numConds = TrialNum
            Else
                numConds = dt_Tip.Rows.Count
            End If
            For i1 = 0 To numConds - 1 'rows
                If Not IsDBNull(dt_Tip.Rows(i1).Item("angle")) Then
                    r += 1
                    For j1 = 0 To dt_Tip.Columns.Count - 1 'cols
                        collCCTs.Add(dt_Tip.Rows(i1).Item(j1), Format(r, "00") & "_" & dt_Tip.Columns(j1).ColumnName)
                    Next
                End If
            Next
            collCCTs.Add(r, "rowcount")
            PutDatatableIntoStrings = r
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function


    Private kn As String
    Private knm As String
    ''' <summary>
    ''' Picks the unit suffixes and the pole limits, then runs every active case in turn.
    ''' StructParameters is a value type, so an empty or unknown pole type leaves all limits at
    ''' zero. Each case then skips the strength check, because UL stays 0.
    ''' </summary>
    Private Function RunThroughLoadCases() As (String, Dictionary(Of String, Object))
        Dim R As String
        R = ""

        Dim Polecode As StructParameters = New StructParameters
        Try
            If clspnwmodel.Metric Then
                kn = " kN"
                knm = " kN.m"
            Else
                kn = " lbs"
                knm = " ft.lbs"
            End If

            Dim StandardTemp As Single = clspnwmodel.StandardTemperature

            Dim Sp As (Structures.modStructures.StructParameters?, Boolean) = Structures.modDBs.GetPoleStructure(TiploadPoleObject.PoleType, False)
            If TiploadPoleObject.PoleType.Length > 0 AndAlso Not IsNothing(Sp.Item1) Then
                Polecode = Sp.Item1
            End If
            LoadNames.Clear()
            ' Reset so the first case is stored at index 1 of FullReport and WorstDir.
            LoadsTicked = 0
            Dim arrLoads() As String = {"loading1", "loading2", "loading3", "loading4", "loading5", "loading6", "loading7"}

            For j1 As Int16 = 0 To ActiveLoadCases.Count - 1

                ProcessOneLoadCase(R, Polecode, j1)

            Next

            Return (R, dictResults)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function
    ''' <summary>
    ''' Runs one load case and builds its text block and result dictionary. The pieces are the main
    ''' tip load, face and side loads for non-round poles, strength and foundation checks, stay
    ''' loads, over-limit conductors and kingbolt loads. sResult is ByRef and keeps growing across
    ''' cases. Any failure shows a message and the case is left out of dictResults.
    ''' </summary>
    Private Sub ProcessOneLoadCase(ByRef sResult As String, sPole As StructParameters, j1 As Int16)
        Dim i As Int16
        Dim Lname As String
        Dim sResstring As String
        Dim reswnd As Single
        Dim srf As Single
        Dim Lcode As String
        Try
            ' Keys(j1) is the j1-th key in enumeration order, so j1 runs from 0 up to
            ' ActiveLoadCases.Count minus 1.
            Lname = ActiveLoadCases(ActiveLoadCases.Keys(j1)).ID
            LoadsTicked += 1
            LoadNames.Add(Lname)
            sResstring = ""
            srf = ActiveLoadCases(ActiveLoadCases.Keys(j1)).StrengthReductionFactor
            Lcode = ActiveLoadCases(ActiveLoadCases.Keys(j1)).LoadingInIni


            Dim _dictRes = TiploadFor1loadcase(Lname, Lcode, Polea, collCCTs) 'this is the main calculation

            _dictRes.Add("loadname", Lname)
            SaveArrays(_dictRes("array"), Lname)

            Dim UL As Single
            ' strengthclass 1 to 4 picks the limit compared against. Any other value leaves UL at
            ' 0, and the strength check is skipped.
            Select Case GetPnWOpt(Lcode, "strengthclass")
                Case 1
                    UL = sPole.limitultimate
                Case 2
                    UL = sPole.limitnowind
                Case 3
                    UL = sPole.limitwind1
                Case 4
                    UL = sPole.limitwind2
            End Select

            'transfer the result into the array of reports
            Dim IntArray(359) As loadsByWindAngle
            If Not IsNothing(_dictRes("array")) Then
                ' Assumes the array from CalcTipLoad has 360 entries, one per degree.
                Array.Copy(_dictRes("array"), IntArray, 360)
                For i = 0 To 359
                    FullReport(LoadsTicked, i) = IntArray(i)
                Next
            End If

            WorstDir(LoadsTicked) = _dictRes("worst dir")

            sResult = sResult + CR & "<B>" & Lname & " Load: </b>" & _dictRes("load").ToString & kn
            ' A direction is printed only for a positive load.
            If _dictRes("load") > 0 Then
                sResult = sResult + " @ " & _dictRes("direction").ToString & "°"
            End If

            sResult = sResult + CR & "Moment: " & Math.Round(_dictRes("load") * Polea.LeverArm, 2) & knm & CR
            'stay info 
            If _dictRes("effectivestaydirn") <> -1 Then
                sResult = sResult + "[Only stay at " & _dictRes("effectivestaydirn").ToString & "° is effective]" + CR
            End If
            ' iswindload is stored for every case, and the "Wind from" line is added only when
            ' NotaWindLoad returns False.
            If NotaWindLoad(Lname) Then
                _dictRes.Add("iswindload", False)
            Else
                sResult = sResult + "(Wind from " & _dictRes("worst dir") & "°)" & CR
                _dictRes.Add("iswindload", True)
            End If
            ' Non-round poles also report face and side loads, with moments as the absolute value
            ' of load times LeverArm. For example, -2.5 kN with a lever arm of 10 gives 25 kN.m.
            If Not TiploadPoleObject.Round Then

                sResult = sResult + "Load-long: " & _dictRes("worst-face").ToString & kn + CR
                sResult = sResult + "Moment: " & (Math.Abs(Math.Round(_dictRes("worst-face") * Polea.LeverArm, 2))) & knm & CR

                sResult = sResult + "Load-trans: " & _dictRes("worst-side").ToString & kn + CR
                sResult = sResult + "Moment: " & (Math.Abs(Math.Round(_dictRes("worst-side") * Polea.LeverArm, 2))) & knm & CR

                sResult = sResult + "Worst load on face: " & Math.Round(_dictRes("worst-tip-on-face"), 2) & kn & CR
                If Not NotaWindLoad(Lname) Then sResult = sResult + "(Wind from " & _dictRes("worst-tip-on-face-windangle") & "°)" & CR
                sResult = sResult + "Worst load on side: " & Math.Round(_dictRes("worst-tip-on-side"), 2) & kn & CR
                If Not NotaWindLoad(Lname) Then sResult = sResult + "(Wind from " & _dictRes("worst-tip-on-side-windangle") & "°)" & CR
            End If


            'now just check if there is a defined limit If so need to do checks.
            If UL > 0 Then 'is poleload polestrenght>1
                DoCheckAgainstPoleStrength(sResult, sPole, sResstring, srf, _dictRes, UL, reswnd)
            End If
            ' The foundation check runs only in metric and when a strength is set. Round poles
            ' compare the resultant load; other poles compare the larger of the absolute face and
            ' side loads. For example, face -6, side 4 and strength 5 trip the message.
            If clspnwmodel.Metric Then
                If api.FoundationStrength > 0 Then
                    If TiploadPoleObject.Round Then
                        If _dictRes("load") > api.FoundationStrength Then
                            sResult = sResult + "Tipload exceeds Foundation strength" + CR
                        End If
                    Else
                        If Math.Max(Math.Abs(_dictRes("worst-face")), Math.Abs(_dictRes("worst-side"))) > api.FoundationStrength Then
                            sResult = sResult + "Tipload exceeds Foundation strength" + CR
                        End If
                    End If
                End If
            End If

            ' "result" is present only when the strength check ran and set a PASS or FAIL string.
            If sResstring <> "" Then
                _dictRes.Add("result", sResstring)
            End If
            If _dictRes("stayloads").ToString.Length > 0 Then
                sResult = sResult + _dictRes("stayloads") & CR
            End If
            sResult = sResult + "Vertical load: " & _dictRes("vert").ToString & kn & CR


            'add in the percentage loaded stuff from overload.log
            sResult = CheckOverTension(sResult, _dictRes)

            ' The unstayed maximum is shown only when stay loads exist and could be calculated.
            If _dictRes("stayloads").ToString.Length > 0 AndAlso _dictRes("stayloads") <> "Stay loads cannot be calculated." Then
                sResult = sResult + "Max unstayed load: " & _dictRes("worst load unstayed").ToString & kn
                If _dictRes("worst load unstayed") > 0 Then
                    sResult = sResult + " @ " & _dictRes("worst load unstayed dir").ToString & "°"
                End If
                sResult = sResult + CR
            End If

            _dictRes.Add("summary", sResult)

            ' Uses api.Ftfactor and api.Wnfactor as TiploadFor1loadcase just set them for this
            ' case, and the xarm loads at this case's worst wind direction.
            CalcKingboltLoads(_dictRes("xarmloads"), Polea.ID, api.Ftfactor, api.Wnfactor, _dictRes("worst dir"), Lname)
            'add the kingbolt load table to the _dictres
            _dictRes.Add("kingboltloads", dtKingboltResults)


            ' A case name already in dictResults makes Add throw, and the catch leaves this case
            ' out.
            dictResults.Add(Lname, _dictRes)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' "overlimit" is a Collection of Collections, each read by condcode, direction, attht and
    ''' percentloaded, and each added as a three-line entry.
    ''' </summary>
    Private Function CheckOverTension(ByVal sResult As String, ByVal dictRes As Dictionary(Of String, Object)) As String
        'if it exists
        If dictRes.ContainsKey("overlimit") Then

            Dim a As Collection = dictRes("overlimit")

            For i As Int16 = 1 To a.Count
                Dim b As Collection = a(i)
                sResult = sResult + "Over limit: Cond: " & b("condcode") & CR _
                    & "Direction " & b("direction") & "°" & "; Height " & b("attht") & CR _
                    & "@ " & b("percentloaded") & "%" & CR

            Next
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Puts dt into a new DataSet and writes it, with schema, to a fixed path. Any failure is only
    ''' shown as a message.
    ''' </summary>
    Private Sub SaveXarmLoads(ByRef dt As DataTable)
        Try
            Dim ds As New DataSet
            ds.Tables.Add(dt)
            ds.WriteXml("q:\temp\xarm1.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes this case's pressure, factor, temperature and ice values from its ini section into
    ''' the api, loads the pole and conductors, creates the xarm loads table, then runs CalcTipLoad.
    ''' The factors stay in the api afterwards, and CalcKingboltLoads reads them. On an exception it
    ''' returns Nothing.
    ''' </summary>
    Public Function TiploadFor1loadcase(ByVal ldname As String, ByVal ld As String, _Polea As PoleData, _collCCTs As Collection) As Dictionary(Of String, Object)
        Dim _d As New Dictionary(Of String, Object)

        Try
            api.WindPressOnPole = GetPnWOpt(ld, "windpole")
            api.WindPressOnConductors = GetPnWOpt(ld, "windcond")
            api.Ftfactor = GetPnWOpt(ld, "ftfactor")
            api.Wnfactor = GetPnWOpt(ld, "wnfactor")
            api.Gsfactor = GetPnWOpt(ld, "gsfactor")
            api.Gcfactor = GetPnWOpt(ld, "gcfactor")
            api.Temp = GetPnWOpt(ld, "temp")
            api.Loading = GetPnWOpt(ld, "ice")
            api.WindPressPlant = GetPnWOpt(ld, "windplant")

            api.LoadTipData(_Polea, _collCCTs)

            'the main calculation
            PnWModel.DataTablesFunctions.XarmLoadsCreate()
            ' With logging on, the log name gets a random suffix, such as "Wind.0.53", so repeated
            ' runs of one case get separate names. Randomize seeds Rnd from the timer.
            If GetPnWOpt("misc", "logtipload") Then
                Randomize()
                _d = _api.CalcTipLoad(ldname & "." & Rnd(), ldname)
            Else
                _d = _api.CalcTipLoad("", ldname)
            End If

            Return _d


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Compares loads with the pole limits, each scaled by StRedfact after api.ConvkN2lbs. It
    ''' appends the outcome to sResult and sets sResstring to PASS or FAIL. Round poles use polestre
    ''' for the horizontal check. Other poles use limitultimate for the face and limitTrans for the
    ''' side.
    ''' </summary>
    Private Sub DoCheckAgainstPoleStrength(ByRef sResult As String, sPole As StructParameters, ByRef sResstring As String, ByVal StRedfact As Single, ByRef _dictRes As Dictionary(Of String, Object), ByVal polestre As Single, ByRef sLoad1 As Single)
        Try
            'dont need to change stredfact, already applied.


            Dim vertStre As Single
            ' Only a positive limitdownult enables the vertical and combined checks.
            If sPole.limitdownult > 0 Then
                vertStre = sPole.limitdownult
            Else
                vertStre = 0
            End If
            If TiploadPoleObject.Round Then 'round poles horizontal load only

                sResult = sResult + "Pole capacity ØR: " & Math.Round((StRedfact * api.ConvkN2lbs(polestre, False)), 1).ToString & kn & CR
                _dictRes.Add("polecapacity", Math.Round(StRedfact * polestre, 1))


                ' Percent loaded is load divided by reduced capacity. For example, load 8,
                ' StRedfact 0.8 and limit 20 give 8/16, which is 50%.
                sLoad1 = Math.Round(((_dictRes("load")) / (StRedfact * api.ConvkN2lbs(polestre, False))) * 100, 0)
                sResult = sResult + sLoad1.ToString & "% loaded (horizontal)" & CR
                _dictRes.Add("%hor", sLoad1.ToString)


                If vertStre > 0 Then
                    'vertical load
                    sLoad1 = Math.Round(((_dictRes("vert")) / (StRedfact * api.ConvkN2lbs(vertStre, False))) * 100, 0)
                    sResult = sResult + sLoad1.ToString & "% loaded (vertical)" & CR
                    _dictRes.Add("%vert", sLoad1.ToString)

                    ' The combined ratio adds the horizontal and vertical ratios. For example,
                    ' 8/16 plus 3/12 gives 0.75, and that passes only if it is below 1 and the
                    ' horizontal load is within capacity.
                    Dim LoadCheck As Single = _dictRes("load") / (StRedfact * api.ConvkN2lbs(polestre, False)) + (_dictRes("vert") / (StRedfact * api.ConvkN2lbs(vertStre, False)))
                    sResult = sResult + "B&C check: " & Math.Round(LoadCheck, 2) & CR
                    _dictRes.Add("B&C check", Math.Round(LoadCheck, 2))
                    If (StRedfact * api.ConvkN2lbs(polestre, False) >= _dictRes("load")) And (LoadCheck < 1) Then
                        sResult = sResult + "PASS (combined)" & CR
                        sResstring = "PASS (combined)"
                    Else
                        sResult = sResult + "FAIL (combined)" & CR
                        sResstring = "FAIL (combined)"
                    End If

                Else
                    If (StRedfact * api.ConvkN2lbs(polestre, False)) >= _dictRes("load") Then
                        sResult = sResult + "PASS (horizontal)" & CR
                        sResstring = "PASS (horizontal)"
                    Else
                        sResult = sResult + "FAIL (horizontal)" & CR
                        sResstring = "FAIL (horizontal)"
                    End If
                    sResult = sResult + "(Combined load not checked)" & CR
                    sResstring = sResstring & vbCrLf & "(Combined load not checked)"
                End If

            Else
                ' Face and side capacities are printed as face/side.
                sResult = sResult + "Pole capacity ØR: " & Math.Round((StRedfact * api.ConvkN2lbs(sPole.limitultimate, False)), 1).ToString & "/" & Math.Round((StRedfact * api.ConvkN2lbs(sPole.limitTrans, False)), 1).ToString & kn & CR

                sLoad1 = Math.Abs(Math.Round(((_dictRes("worst-face")) / (StRedfact * api.ConvkN2lbs(sPole.limitultimate, False))) * 100, 0))
                sResult = sResult + sLoad1.ToString & "% loaded (face)" & CR
                _dictRes.Add("%face", sLoad1.ToString)

                sLoad1 = Math.Abs(Math.Round(((_dictRes("worst-side")) / (StRedfact * api.ConvkN2lbs(sPole.limitTrans, False))) * 100, 0))
                sResult = sResult + sLoad1.ToString & "% loaded (side)" & CR
                _dictRes.Add("%side", sLoad1.ToString)
                If vertStre <= 0 Then
                    If (StRedfact * api.ConvkN2lbs(sPole.limitultimate, False) >= Math.Abs(_dictRes("worst-face"))) And (StRedfact * api.ConvkN2lbs(sPole.limitTrans, False) >= Math.Abs(_dictRes("worst-side"))) Then
                        sResult = sResult + "PASS (horizontal)" & CR
                        sResstring = "PASS (horizontal)"
                    Else
                        sResult = sResult + "FAIL (horizontal)" & CR
                        sResstring = "FAIL (horizontal)"
                    End If

                    sResult = sResult + "(Combined load not checked)" & CR
                    sResstring = sResstring & vbCrLf & "(Combined load not checked)"


                Else 'vert strength >0
                    'units need to be similar
                    'so tension load & limit are lbs
                    Dim MaxLoadPu As Single = Math.Max(Math.Abs(_dictRes("worst-face")) / api.ConvkN2lbs(sPole.limitultimate, False), Math.Abs(_dictRes("worst-side")) / api.ConvkN2lbs(sPole.limitTrans, False))
                    Dim LoadCheck As Single = (MaxLoadPu / StRedfact) + (_dictRes("vert") / (StRedfact * api.ConvkN2lbs(vertStre, False)))
                    sResult = sResult + "B&C check: " & Math.Round(LoadCheck, 2) & CR
                    If (StRedfact * api.ConvkN2lbs(sPole.limitultimate, False) >= Math.Abs(_dictRes("worst-face"))) And (StRedfact * api.ConvkN2lbs(sPole.limitTrans, False) >= Math.Abs(_dictRes("worst-side"))) And (LoadCheck < 1) Then
                        sResult = sResult + "PASS (combined)" & CR
                        ' The trailing line break lets the biaxial result follow on its own line
                        ' in sResstring.
                        sResstring = "PASS (combined)" & vbCrLf
                    Else
                        sResult = sResult + "FAIL (combined)" & CR
                        sResstring = "FAIL (combined)" & vbCrLf
                    End If

                    ' The biaxial option defaults to on when missing from the options.
                    If api.GetPnWOpt("tiploads", "biaxial_check", True) Then
                        Dim ret = DoBiaxialCheck(_dictRes, sPole, vertStre, StRedfact)
                        sResult = sResult + ret.Item1 & CR
                        sResstring = sResstring & ret.Item2
                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the biaxial check only when the vertical per-unit load is below 0.7. The exponent is
    ''' 0.92 + 0.83 × vertical. For example, vertical 0.25 gives 1.1275, and face 0.5 with side 0.4
    ''' sum to about 0.81, a pass. It returns the display text with the result, and the result
    ''' alone.
    ''' </summary>
    Private Function DoBiaxialCheck(ByRef _dictRes As Dictionary(Of String, Object), sPole As StructParameters, ByVal PoleVertStrength As Single, ByVal StRedfact As Single) As (String, String)
        Try

            Dim vertLoadPu As Single = Math.Abs(_dictRes("vert") / (StRedfact * api.ConvkN2lbs(PoleVertStrength, False)))
            If vertLoadPu < 0.7 Then
                Dim FaceLoadPu As Single = Math.Abs(_dictRes("worst-face") / (StRedfact * api.ConvkN2lbs(sPole.limitultimate, False)))
                Dim SideLoadPu As Single = Math.Abs(_dictRes("worst-side") / (StRedfact * api.ConvkN2lbs(sPole.limitTrans, False)))
                Dim power As Single = 0.92 + 0.83 * vertLoadPu
                Dim biaxial As Single = (FaceLoadPu ^ power) + (SideLoadPu ^ power)

                Dim s As String = "Biaxial check: " & Math.Round(biaxial, 2).ToString & CR
                Dim s1 As String
                If biaxial <= 1 Then
                    s1 = "PASS (Biaxial)"
                Else
                    s1 = "FAIL (Biaxial)"
                End If
                Return (s + s1, s1)
            Else
                Return ("(Biaxial check not performed)", "(Biaxial check not performed)")
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Add throws if the case name is already present. dictArrays is cleared at the start of each
    ''' run.
    ''' </summary>
    Private Sub SaveArrays(ByVal anArray As Array, ByVal LoadCaseName As String)
        Try
            'add the array into the dict
            'will return an array of 360 entries
            dictArrays.Add(LoadCaseName, anArray)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>
    ''' For each distinct attachment height in RawData, in ascending order, sums the rows at that
    ''' height and at WindAngle. Each row adds (ftx×Ftfactor + wnx cond×Wnfactor) × num conductors,
    ''' and likewise for y. The resultant and its direction are stored as one dtKingboltResults row.
    ''' For example, ftx 1, wnx 0.5, factors 1.2 and 1.5 and 3 conductors give 5.85 in x.
    ''' </summary>
    Private Sub CalcKingboltLoads(ByVal RawData As DataTable, ByVal PoleID As String, ByVal Ftfactor As Single, ByVal Wnfactor As Single, ByVal WindAngle As Single, ByVal aLoad As String)
        Dim dr As DataRow
        Dim drCurr As DataRow
        Dim drArr() As DataRow
        Dim FtX As Single
        Dim FtY As Single
        Dim al As New List(Of Single)
        Dim dv As New DataView
        Try
            dv.Table = RawData
            dv.Sort = "attht"
            ' ToTable with distinct set to True keeps one row per height value.
            Dim dt2 As DataTable = dv.ToTable("dt2", True, "attht")
            For Each drCurr In dt2.Rows
                al.Add(drCurr("attht"))
            Next
            Dim m As New clsMisc
            For Each Ht As Single In al
                FtX = 0
                FtY = 0
                ' The invariant culture keeps a dot as the decimal separator, as the DataTable
                ' filter syntax needs.
                drArr = RawData.Select("attht=" & Ht.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND windangle=" & WindAngle.ToString(System.Globalization.CultureInfo.InvariantCulture))
                For j As Int16 = 0 To drArr.Count - 1 Step 1
                    FtX += (((drArr(j).Item("ftx") * Ftfactor) + (drArr(j).Item("wnx cond") * Wnfactor)) * (drArr(j).Item("num conductors")))
                    FtY += (((drArr(j).Item("fty") * Ftfactor) + (drArr(j).Item("wny cond") * Wnfactor)) * (drArr(j).Item("num conductors")))
                Next

                dr = dtKingboltResults.NewRow
                dr("poleid") = TiploadPoleObject.ID
                dr("attht") = Ht
                dr("load") = Math.Round(Math.Sqrt(FtX ^ 2 + FtY ^ 2), 2)
                'add the direction
                dr("direction") = m.ReturnResultAngleEX(FtX, FtY)
                dr("loadname") = aLoad 'name of the loadcase
                dtKingboltResults.Rows.Add(dr)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only the by-name overload records FileNameLast.
    ''' </summary>
    Sub OpenTiploadFile(ByVal FileName As String, ByVal MergeOnly As Boolean)
        OpenFilesClass.OpenTiploadFile(FileName, MergeOnly)
        FileNameLast = FileName
    End Sub
    Sub OpenTiploadFile(ByVal sStream As IO.MemoryStream, ByVal MergeOnly As Boolean)
        OpenFilesClass.Openv7TiploadFile(sStream, MergeOnly)
    End Sub

    ''' <summary>
    ''' Counts every row, including rows without an angle that the calculation skips.
    ''' </summary>
    Public Function ThereAreCCTS() As Boolean
        If dt_Tip.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' TableNewRow fires when NewRow is called, so a grid's new row arrives pre-filled from the
    ''' options. An empty defcond falls back to the first conductor in CondsDB. Span length, mes and
    ''' sectlen all take defspan.
    ''' </summary>
    Private Sub NewRowAddedToCCTsGrid(sender As Object, e As DataTableNewRowEventArgs) Handles dt_Tip.TableNewRow
        Try
            e.Row.Item("include") = True
            e.Row.Item("iceperc") = 1
            e.Row.Item("vertical") = 0

            Dim def As String = GetPnWOpt("misc", "defcond", "")
            If def = "" Then
                Dim Tmp As CondParameters = CondsDB(1)
                def = Tmp.Code
            End If
            e.Row.Item("conductor") = def
            e.Row.Item("num conductors") = GetPnWOpt("tiploads", "numconds", "3")

            e.Row.Item("span length") = GetPnWOpt("sagten", "defspan", "100")
            e.Row.Item("mes") = GetPnWOpt("sagten", "defspan", "100")
            e.Row.Item("sectlen") = GetPnWOpt("sagten", "defspan", "100")
            e.Row.Item("tensvalue") = GetPnWOpt("sagten", "deftension", "10")
            e.Row.Item("weight") = 0
            e.Row.Item("diam") = 0
            If clspnwmodel.StressStrain Then
                e.Row.Item("tenstype") = "Tension"
            Else
                def = GetPnWOpt("sagten", "tensiontype", "%CBL")
                e.Row.Item("tenstype") = def
            End If
            ' The default attachment height is the pole height less defbelowtip. For example, 11 -
            ' 0.15 gives 10.85.
            e.Row.Item("attach ht") = Math.Round(TiploadPoleObject.Height - CSng(GetPnWOpt("profiler", "defbelowtip", ".15")), 3)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
                System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the project for a new file. With OldHt at 0, the next height change is adopted
    ''' without a prompt.
    ''' </summary>
    Sub ClearModel()
        Try
            dt_Tip.Rows.Clear()
            TiploadPoleObject.Round = True
            TiploadPoleObject.Clear()
            oStay1.Include = False
            oStay2.Include = False
            oPlant1.Include = False
            oPlant2.Include = False
            FileNameLast = ""
            collImages.Clear()
            TipXML.Clear()
            OldHt = 0
            DictField.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' A mirrored row is turned by 180° and wrapped into 0–359. For example, 270 becomes 450, then
    ''' 90.
    ''' </summary>
    Sub AddRow(ByVal rw As DataRow, ByVal bMirror As Boolean)
        Try
            'add row to the grid
            If bMirror Then
                With rw
                    .Item("angle") = .Item("angle") + 180
                    If rw("angle") >= 360 Then .Item("angle") = .Item("angle") - 360
                End With
            End If
            dt_Tip.Rows.Add(rw)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
             System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' A delete cannot be stopped while RowDeleting runs, so on No the row's values are kept here
    ''' and RowDeleted puts the row back.
    ''' </summary>
    Private KeptRow() As Object

    Private Sub dt_Tip_RowDeleting(sender As Object, e As DataRowChangeEventArgs) Handles dt_Tip.RowDeleting
        Try
            ' A Yes keeps nothing, so dt_Tip_RowDeleted returns at once and the delete stands.
            Select Case MsgBox("Are you sure you want to delete this row?", MsgBoxStyle.YesNo, "Delete row")
                Case MsgBoxResult.No
                    KeptRow = e.Row.ItemArray
                Case MsgBoxResult.Yes

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
             System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' A row that was saved or opened is only marked deleted, and comes back with its edits. A row
    ''' added since the last save has already left the table, as RejectChanges would take it out.
    ''' </summary>
    Private Sub dt_Tip_RowDeleted(sender As Object, e As DataRowChangeEventArgs) Handles dt_Tip.RowDeleted
        ' Runs only for a delete that was refused in dt_Tip_RowDeleting.
        If KeptRow Is Nothing Then Exit Sub
        Try
            If e.Row.RowState = DataRowState.Deleted Then
                e.Row.RejectChanges()
                ' RejectChanges restores the last accepted values. The kept values are written
                ' back only when they differ, so edits made since the last save return too.
                If Not KeptRow.SequenceEqual(e.Row.ItemArray) Then e.Row.ItemArray = KeptRow
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
             System.Reflection.MethodInfo.GetCurrentMethod().Name)
        Finally
            ' Cleared in every case, so the next delete is asked about afresh.
            KeptRow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' rwindex is the row's position in dt_Tip.Rows, including rows without an angle.
    ''' </summary>
    Sub UpdateStrainSectionLength(ByVal rwindex As Int16, ByVal newVal As Single)
        Try
            dt_Tip.Rows(rwindex).Item("sectlen") = newVal
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
             System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only tensvalue and conductor changes recompute tensionkn. The tensionkn write itself also
    ''' raises this event, but the Select ignores that column.
    ''' </summary>
    Private Sub dt_Tip_ColumnChanging(sender As Object, e As DataColumnChangeEventArgs) Handles dt_Tip.ColumnChanging
        Try
            Dim cname As String = e.Column.ColumnName

            Select Case cname
                Case "tensvalue"
                    UpdateEquivkN(e)
                Case "conductor"
                    UpdateEquivkN(e)
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
         System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only under the kN standard. The changing column's new value is still only in
    ''' ProposedValue, so it is used in place of the row's value for that column. Under %CBL,
    ''' tensionkn is value × CBL / 100; for example, 20 with a CBL of 50 gives 10. Under "tension",
    ''' the value is copied unchanged.
    ''' </summary>
    Private Sub UpdateEquivkN(e As DataColumnChangeEventArgs)
        Try
            If api.StandardToUse = SelectedStandard.kN Then
                With e.Row
                    Dim new_value As Object = e.ProposedValue
                    Dim condCode As Object = .Item("conductor")
                    If e.Column.ColumnName = "conductor" Then
                        new_value = .Item("tensvalue")
                        condCode = e.ProposedValue
                    End If
                    Select Case (.Item("tenstype") & "").ToString.ToLower
                        Case "%cbl"
                            'get cbl from conductor and work out the tensionkn
                            If Not IsDBNull(condCode) Then
                                If IsNumeric(new_value) Then
                                    Dim cond As CondParameters = CondsDB.Item(condCode)
                                    .Item("tensionkn") = Math.Round(new_value * cond.CBL / 100, 2)
                                End If
                            End If
                        Case "tension"
                            If IsNumeric(new_value) Then
                                .Item("tensionkn") = new_value
                            End If
                    End Select
                End With
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
         System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the sag-from-field dialog, pre-filled when field data exists under exFieldDataKey. It
    ''' then works out the stringing tension from the measured sag, temperature, span, conductor,
    ''' MES and the height difference RAttHt - LAttHt. The new field object is only returned;
    ''' storing it is left to SaveFieldData(rw, fld). On failure it returns (0, Nothing).
    ''' </summary>
    Public Function GetStringingTensionFromFieldData(ByVal Cond As String, ByVal MES As Single, ByVal span As Single,
                                                     ByVal Vert As Single, ByVal exFieldDataKey As Integer
                                                     ) As (Single, SagFromFieldObject)
        Try
            Dim sff As New SagFromField.SagFromField("DRHF")

            If DictField.ContainsKey(exFieldDataKey) Then
                sff.InsertExData(DictField.Item(exFieldDataKey))

            End If
            sff.labelTemp = Nothing
            sff.ShowDialog()
            Dim StrTens As Single

            StrTens = clspnwmodel.StrTensfromSag(sff.MidSpanSag, sff.Temp, sff.Span, Cond, MES, sff.RAttHt - sff.LAttHt)

            Dim sFieldData As New SagFromFieldObject
            With sFieldData
                .DistFromLeft = sff.DistFromLeft
                .LAttHt = sff.LAttHt
                .MidClearance = sff.MidClearance
                .Offset = sff.Offset
                .RAttHt = sff.RAttHt
                .Sag = sff.MidSpanSag
                .Span = sff.Span
                .Temp = sff.Temp
            End With

            Return (StrTens, sFieldData)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
            System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Return (0, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Replaces any entry for the row's "unique" value, so each row holds at most one field-data
    ''' object. SavetoStream writes these entries as FieldData elements.
    ''' </summary>
    Public Sub SaveFieldData(rw As DataRow, fld As SagFromFieldObject)
        Try
            If DictField.ContainsKey(rw("unique")) Then
                DictField.Remove(rw("unique"))
            End If

            DictField.Add(rw("unique"), fld)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" &
            System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try


    End Sub

End Class
