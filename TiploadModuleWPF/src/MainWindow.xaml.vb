Option Compare Text

Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading

Imports TiploadModel.Module1
Imports PnWModel
Imports Structures
Imports Structures.modStructures
Imports System.Data


Partial Public Class TiploadMainWindow
    Inherits Window


    ''' <summary>Set up the controls on the Foundation tab </summary>
    Private Sub SetUpFoundationTab()
        Dim dialogDefault As String

        Try
            'Populate the soils combo on the foundation  tab.
            cmbSoilTypes.Items.Add("")
            ' The soil list, the default soil and the 1.8 footing factor are set only when the
            ' soil table is loaded. The leading blank allows no soil.
            If Not IsNothing(clspnwmodel.Soil_table) Then
                For Each r As DataRow In clspnwmodel.Soil_table.Rows
                    cmbSoilTypes.Items.Add(r("code"))
                Next

                'Default
                dialogDefault = CStr(clspnwmodel.GetPnWOpt("soils", "default", ""))
                cmbSoilTypes.Text = dialogDefault
                txtFootingFactor.Text = "1.8"
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>Set up the controls on the Stays tab </summary>
    Private Sub SetUpStaysTab(ByVal SetFilter As String)
        Dim aList As New List(Of String)

        Try


            'Populate the stay combos, based on the stay dbase
            cmbStay1.Items.Clear()
            ' Both combos are cleared first so calling again with another filter does not stack
            ' entries. The leading blank allows no stay.
            cmbStay2.Items.Clear()
            cmbStay1.Items.Add("")
            cmbStay2.Items.Add("")
            aList = ClsModel.GetListOfStays(SetFilter)
            For Each s As String In aList
                cmbStay1.Items.Add(s)
                cmbStay2.Items.Add(s)
            Next


            cmbPoleClass.Items.Add("")

            For Each o As Object In clspnwmodel.SpeciesDB
                ' DirectCast throws if an item is not aSpecies, which stops the rest of the list
                ' from loading.
                Dim c As aSpecies = DirectCast(o, aSpecies)
                cmbPoleClass.Items.Add(c.Code)
            Next


            ' The factor defaults to 0.8 and is shown to two decimals, giving "0.80".
            lblStaySRF.Content = "Stay Strength Reduction Factor: " & Format(clspnwmodel.GetPnWOpt("tiploads", "staysrf", 0.8F), "0.00")


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>Set up the controls on the Insulator tab </summary>
    Private Sub SetUpPlantTabs(Optional ByVal SetFilter As String = "")

        Try

            'Populate the insulators combo, based on the insulator dbase
            If clspnwmodel.PlantDB.Count > 0 Then
                cmbPlant1.Items.Clear()
                cmbPlant2.Items.Clear()
                cmbPlant1.Items.Add("")
                ' Only the first plant slot offers "Fixed Load", matching oPlant1 being a
                ' FixedLoad with its own Load value.
                cmbPlant1.Items.Add("Fixed Load")
                cmbPlant2.Items.Add("")
                Dim aList As New List(Of String)
                ' The filter applies only when chkFilterPlant is ticked; otherwise the full list
                ' is requested. When PlantDB is empty the combos keep their previous items.
                aList = ClsModel.GetListOfPlant(CStr(IIf(chkFilterPlant.IsChecked.Value, SetFilter, "")))
                For Each s As String In aList
                    cmbPlant1.Items.Add(s)
                    cmbPlant2.Items.Add(s)
                Next
            End If

            lblFixedLoad.Visibility = Visibility.Visible
            txtFixedLoad.Visibility = Visibility.Visible
            ' Each call resets the fixed load to 0, overwriting any entry.
            txtFixedLoad.Text = "0"

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>Set up the controls on the General tab </summary>
    Private Sub SetUpGeneralTab()
        Dim aUnitsText As String
        Try
            lblStdTemp.Content = clspnwmodel.StandardTemperature.ToString
            If clspnwmodel.Metric Then
                aUnitsText =
                    "Distances: metres/mm" & vbCrLf _
                    & "Pressures: " & api.WindUnits() & vbCrLf _
                    & "Temperatures: °C" & vbCrLf _
                    & "Tensions: kN"
            Else
                aUnitsText =
                    "Distances: feet/in" & vbCrLf _
                    & "Pressures: lb/ft²" & vbCrLf _
                    & "Temperatures: °F" & vbCrLf _
                    & "Tensions: lb"
            End If
            lblUnits.Content = aUnitsText

            'Client defined variables
            Dim aPointFlexText() As String = {
                "Fraction of sinking depth, below ground",
                "% of pole length, from butt",
                "Distance below ground"
            }
            ' The pointflex option is one-based: 1 picks the first text and 3 the last. Any other
            ' value throws and is reported, leaving lblPoint unchanged.
            aUnitsText = aPointFlexText(CShort(clspnwmodel.GetPnWOpt("tiploads", "pointflex")) - 1)
            lblPoint.Content = aUnitsText

            ' The factor is shown to one decimal, so 1 displays as "1.0".
            lblPTAllowance.Content = Format(clspnwmodel.GetPnWOpt("tiploads", "poletopfactor", "1"), "0.0")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>When it is time to close </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            ' CancelEventArgs is a reference type, so setting Cancel inside CloseWindow already
            ' reaches the caller's object.
            e = CloseWindow(e)
            ' These run whether or not the close was cancelled.
            MRUlist.SaveList(MRUfile)
            SaveBackColour()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary> Save the colour scheme </summary>
    Private Sub SaveBackColour()
        Try
            ' The background brush is stored as its string form; any failure here is ignored so
            ' closing carries on.
            iniOptions.Write("windows", "wpftipload", stkBack.Background.ToString)
        Catch
        End Try
    End Sub

    ''' <summary>Close the window </summary>
    ''' <param name="e">Used to cancel the close</param>
    Private Function CloseWindow(ByVal e As System.ComponentModel.CancelEventArgs) As System.ComponentModel.CancelEventArgs
        Try

            'If there were model changes then ask the user what to do.
            If ClsModel.dt_Tip.GetChanges() IsNot Nothing Then
                Select Case MsgBox("Do you want to save the data?", MsgBoxStyle.YesNoCancel, "Tiploads")
                    Case MsgBoxResult.Yes
                        SaveProjectFileIfNotTrialmode()
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Cancel
                        ' Setting Cancel keeps the window open.
                        e.Cancel = True
                End Select
            End If

            ' This runs for every answer, including Cancel.
            notfinished_SaveSelectedLoadsToIni()

            CloseWindow = e

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function


    ''' <summary>Save the current model back to an project file </summary>
    Private Sub SaveProjectFileIfNotTrialmode()

        Try

            If Not GlobalProperties.Trialmode Then

                Dim dlgJob As New Microsoft.Win32.SaveFileDialog
                With dlgJob
                    .Filter = "PnW file (*.pnwx)|*.pnwx"
                    .FileName = txtID.Text
                    .DefaultExt = "pnwx"
                    .OverwritePrompt = True
                    If .ShowDialog() = True AndAlso .FileName <> "" Then
                        'Update the model from the form
                        PassInfoToModel()
                        ClsModel.SaveProjectToXML(.FileName)
                        ' The MRU entry is keyed by the bare file name and stores the full path.
                        MRUlist.Add(Path.GetFileName(.FileName), .FileName)
                    End If
                End With

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>Passes the info from the form to the model </summary>
    Private Sub PassInfoToModel()

        'Selected load cases are done first
        SaveSelectedLoadCasesToModel()

        PassPoleInfoToModel()

        PassStayInfoToModel()

        PassFoundationInfoToModel()

        PassPlantInfoToModel()

    End Sub

    ''' <summary>Save the selected load cases back to the model </summary>
    Private Sub SaveSelectedLoadCasesToModel()

        Dim aLoad As LoadCase

        Try

            ' The dictionary is rebuilt from scratch, so cases unticked since the last save drop
            ' out.
            ClsModel.ActiveLoadCases.Clear()

            'End edit the datagrid
            ForceGridEndEdit(gridLoads)

            ' The Int16 index limits the loop to 32767 rows.
            For i As Int16 = 0 To dt_LoadGrid.Rows.Count - 1
                ' Column 0 is the include flag and column 1 the ID; a row counts only when ticked
                ' with a non-empty ID. A row that fails conversion stops the loop and leaves only
                ' the earlier rows in the model.
                If CBool(dt_LoadGrid.Rows(i).Item(0)) AndAlso dt_LoadGrid.Rows(i).Item(1).ToString.Length > 0 Then
                    aLoad = New LoadCase
                    aLoad.Include = True
                    aLoad.ID = CStr(dt_LoadGrid.Rows(i).Item(1))
                    aLoad.StrengthReductionFactor = CSng(dt_LoadGrid.Rows(i).Item(2))
                    aLoad.LoadingInIni = CStr(dt_LoadGrid.Rows(i).Item(3))
                    ' On a duplicate ID the first row wins and later ones are ignored.
                    If Not ClsModel.ActiveLoadCases.Keys.Contains(aLoad.ID) Then ClsModel.ActiveLoadCases.Add(aLoad.ID, aLoad)
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)

        End Try

    End Sub

    Private Sub ForceGridEndEdit(aGrid As DataGrid)
        ' This is where it all happens - nothing works until I put the code in here.
        ' Code is from here: https://www.codeproject.com/Tips/795168/DataGrid-Button-Doesnt-Update-Bound-Data
        Try
            ' Moving focus out of the grid makes it commit the cell being edited, so dt_LoadGrid
            ' holds the typed value before it is read.
            txtID.Focus()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>Passes the pole info from the form to the model </summary>
    Private Sub PassPoleInfoToModel()

        Dim aPole As PoleObject

        Try
            aPole = ClsModel.TiploadPoleObject
            aPole.AveDiam = api.Convin2mm(txtAveDiam.ToSingle)
            aPole.Face = api.Convin2mm(txtFace.ToSingle)
            aPole.Flex = api.Convft2m(txtContraflex.ToSingle)
            aPole.Height = api.Convft2m(txtHt.ToSingle)
            aPole.ID = txtID.Text
            aPole.Length = api.Convft2m(txtLen.ToSingle)
            ' Orientation is an angle and is stored without a unit conversion.
            aPole.Orientation = txtOrientation.ToSingle
            aPole.Side = api.Convin2mm(txtSide.ToSingle)
            aPole.Sinking = api.Convft2m(txtSunk.ToSingle)
            aPole.Comment = txtComment.Text
            ' Roundness is read from the text boxes, not from the converted values above.
            aPole.Round = IsThePoleRound()
            aPole.PoleType = cmbPoleType.Text
            ' Ground diameter falls back to the average diameter when the ground field is zero or
            ' less, so a blank or 0 entry takes the average.
            aPole.GndDiam = api.Convin2mm(CSng(IIf(txtPoleDiamGnd1.ToSingle > 0, txtPoleDiamGnd1.ToSingle(), aPole.AveDiam)))
            aPole._Class = cmbPoleClass.Text
            aPole.File = txtFileName.Text

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>Determine if the pole is round  </summary>
    Private Function IsThePoleRound() As Boolean
        Try
            ' Only the exact texts "" and "0" make the pole round; "0.0" or a space count as a
            ' rectangular section.
            If txtFace.Text = "" Or txtSide.Text = "" Or txtFace.Text = "0" Or txtSide.Text = "0" Then
                IsThePoleRound = True
            Else
                IsThePoleRound = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function


    ''' <summary>Passes the foundation info from the form to the model </summary>
    Private Sub PassFoundationInfoToModel()

        Dim aFoundation As FoundationObject

        ' This method has no Try, so a failing entry propagates to SaveProjectFileIfNotTrialmode,
        ' whose handler shows the message and skips the write.
        aFoundation = ClsModel.Foundation
        aFoundation.FootingDiameter = api.Convin2mm(txtFooting.ToSingle)
        ' Sinking and height come from the pole tab fields, the same ones PassPoleInfoToModel
        ' reads, so pole and foundation stay in step.
        aFoundation.Sinking = api.Convft2m(txtSunk.ToSingle)
        aFoundation.PoleHeight = api.Convft2m(txtHt.ToSingle)
        aFoundation.FootingFactor = txtFootingFactor.ToSingle
        aFoundation.SoilType = cmbSoilTypes.Text

    End Sub


    ''' <summary>Passes the stay info from the form to the model </summary>
    Private Sub PassStayInfoToModel()

        Dim aStay As StayObject

        Try

            aStay = ClsModel.oStay1
            aStay.Include = chkStay1.IsChecked.Value
            aStay.Code = ReturnValidStayCode(cmbStay1.Text)
            aStay.Direction = txtDirStay1.ToSingle
            aStay.AngletoGround = txtAngleStay1.ToSingle
            aStay.AttachHt = api.Convft2m(txtAttHtStay1.ToSingle)

            aStay = ClsModel.oStay2
            aStay.Include = chkStay2.IsChecked.Value
            aStay.Code = ReturnValidStayCode(cmbStay2.Text)
            aStay.Direction = txtDirStay2.ToSingle
            aStay.AngletoGround = txtAngleStay2.ToSingle
            aStay.AttachHt = api.Convft2m(txtAttHtStay2.ToSingle)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>Return the stay code only if it is in the stays database </summary>
    Private Function ReturnValidStayCode(ByVal txt1 As String) As String

        Try

            ' Appending "" turns Nothing into an empty string before the lookup. Codes not in
            ' StaysDB are stored as empty.
            If clspnwmodel.StaysDB.Contains(txt1 & "") Then
                Return txt1
            Else
                Return ""
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
            Return ""
        End Try
    End Function

    ''' <summary>Passes the plant info from the form to the model </summary>
    Private Sub PassPlantInfoToModel()


        Try

            'Fixed Load
            Dim FL1 As FixedLoad = ClsModel.oPlant1
            FL1.Include = chkPlant1.IsChecked.Value
            FL1.Code = cmbPlant1.Text & ""
            FL1.Direction = txtDirPlant1.ToSingle
            FL1.AttachHt = api.Convft2m(txtAttHtPlant1.ToSingle)
            ' Only the first plant slot carries a load; it goes through Convlbs2kN like the other
            ' entries go through their conversions.
            FL1.Load = api.Convlbs2kN(txtFixedLoad.ToSingle)

            Dim P2 As PlantObject = ClsModel.oPlant2
            P2.Include = chkPlant2.IsChecked.Value
            P2.Code = cmbPlant2.Text & ""
            P2.Direction = txtDirPlant2.ToSingle
            P2.AttachHt = api.Convft2m(txtAttHtPlant2.ToSingle)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>Put stuff from the model into the form </summary>
    Private Sub InsertModelInfoIntoForm()
        'Populate the form
        InsertPoleInfoIntoForm()
        InsertStayInfoIntoForm()
        InsertPlantInfoIntoForm()
        InsertFoundationInfoIntoForm()
    End Sub

    ''' <summary>Put pole info from the model into the form </summary>
    Private Sub InsertPoleInfoIntoForm()
        Dim aPole As PoleObject

        Try
            aPole = ClsModel.TiploadPoleObject
            txtAveDiam.Text = CStr(aPole.AveDiam)
            txtFace.Text = CStr(aPole.Face)
            txtContraflex.Text = CStr(aPole.Flex)
            txtHt.Text = CStr(aPole.Height)
            ' The loaded height is kept in OldHt before any default can change txtHt.
            ClsModel.OldHt = aPole.Height ' record oldheight in case defaults are changed later
            txtID.Text = aPole.ID
            txtLen.Text = CStr(aPole.Length)
            txtOrientation.Text = CStr(aPole.Orientation)
            txtSide.Text = CStr(aPole.Side)
            txtSunk.Text = CStr(aPole.Sinking)
            txtComment.Text = aPole.Comment
            cmbPoleType.Text = aPole.PoleType
            txtFileName.Text = aPole.File

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>Put stay info from the model into the form </summary>
    Private Sub InsertStayInfoIntoForm()
        Dim aStay As StayObject

        Try

            aStay = ClsModel.oStay1
            chkStay1.IsChecked = aStay.Include
            cmbStay1.Text = aStay.Code
            txtDirStay1.Text = CStr(aStay.Direction)
            txtAngleStay1.Text = CStr(aStay.AngletoGround)
            txtAttHtStay1.Text = CStr(aStay.AttachHt)

            aStay = ClsModel.oStay2
            chkStay2.IsChecked = aStay.Include
            cmbStay2.Text = aStay.Code
            txtDirStay2.Text = CStr(aStay.Direction)
            txtAngleStay2.Text = CStr(aStay.AngletoGround)
            txtAttHtStay2.Text = CStr(aStay.AttachHt)

            ' Ground diameter and pole class are filled here, not in InsertPoleInfoIntoForm, so
            ' this method must run for those two fields to show the model values.
            txtPoleDiamGnd1.Text = CStr(ClsModel.TiploadPoleObject.GndDiam)
            cmbPoleClass.Text = ClsModel.TiploadPoleObject._Class

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>Put foundation info from the model into the form </summary>
    Private Sub InsertFoundationInfoIntoForm()
        Dim aFoundation As FoundationObject

        Try

            aFoundation = ClsModel.Foundation
            txtFooting.Text = CStr(aFoundation.FootingDiameter)
            txtFootingFactor.Text = CStr(aFoundation.FootingFactor)
            cmbSoilTypes.Text = aFoundation.SoilType
            ' Strength is shown from the model and is never read back into it.
            Me.lblFoundationStrength.Content = aFoundation.Strength

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>Put plant info from the model into the form </summary>
    Private Sub InsertPlantInfoIntoForm()
        Dim aFL As FixedLoad

        Try

            aFL = ClsModel.oPlant1
            chkPlant1.IsChecked = aFL.Include
            cmbPlant1.Text = aFL.Code
            txtDirPlant1.Text = CStr(aFL.Direction)
            txtAttHtPlant1.Text = CStr(aFL.AttachHt)
            txtFixedLoad.Text = CStr(aFL.Load)


            Dim p2 As PlantObject = ClsModel.oPlant2
            chkPlant2.IsChecked = p2.Include
            cmbPlant2.Text = p2.Code
            txtDirPlant2.Text = CStr(p2.Direction)
            txtAttHtPlant2.Text = CStr(p2.AttachHt)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>Open a Tiploads file provided by stream</summary>
    ''' <param name="sStream">Memorystream of the file</param>
    Public Sub OpenTiploadFile(Optional ByVal sStream As MemoryStream = Nothing, Optional ByVal Mergeonly As Boolean = False)

        'Set a flag because we do not want to set form yet
        LoadingIntoForm = True

        'Clear the flex controls from the form
        Handlers_Remove()

        'Open file and check for errors
        ClsModel.OpenTiploadFile(sStream, Mergeonly)

        'Now put the model info into the form
        InsertModelInfoIntoForm()

        'Everything else after the open
        UpdatePoleTypeSelection(cmbPoleType.Text)

        'Ok that is it - back to normal
        LoadingIntoForm = False


        'Reinstate the flex control
        Handlers_Create()

    End Sub

    ''' <summary>Open a Tipload file </summary>
    Public Sub OpenTiploadFile(Optional ByVal sFilename As String = "", Optional ByVal Mergeonly As Boolean = False)
        Dim OpenFileName As String

        Try


            'Get the filename from a dlg unless it has been passed as an argument
            If sFilename <> "" Then
                OpenFileName = sFilename
            Else
                Dim dlgJob As New Microsoft.Win32.OpenFileDialog
                With dlgJob
                    .Filter = "PnW 7 file (*.pnwx)|*.pnwx|PnW 6 file (*.pnw)|*.pnw"
                    .FileName = ""
                    .CheckFileExists = True
                    .ShowDialog()
                    OpenFileName = .FileName
                End With
            End If

            ' This runs before the file name is checked, so cancelling the dialog still clears the
            ' form unless merging.
            If Not Mergeonly Then Clear()

            ' An empty name means no file was chosen, and nothing is loaded.
            If OpenFileName <> "" Then

                ' Handlers are detached and the flag set while the model fills the form, and both
                ' are restored afterwards.
                Handlers_Remove()

                'Set a flag because we do not want to set form yet
                LoadingIntoForm = True

                ClsModel.OpenTiploadFile(OpenFileName, Mergeonly)

                'Now put the model info into the form
                InsertModelInfoIntoForm()

                'Everything else after the open
                UpdatePoleTypeSelection(cmbPoleType.Text)

                'Ok that is it - back to normal
                LoadingIntoForm = False
                Handlers_Create()

                ' A merge leaves the MRU list and the pole-length lock as they were.
                If Not Mergeonly Then
                    MRUlist.Add(Path.GetFileName(OpenFileName), OpenFileName)

                    'Toggle the pole lengths if an existing pole selected
                    If Not (cmbPoleType.Text = "" OrElse cmbPoleType.Text.ToLower = "user defined") Then
                        PoleLengthsLock(False)
                    Else
                        PoleLengthsLock(True)
                    End If
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>Open an existing job </summary>
    Private Sub OpenMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles OpenMenuItem.Click
        ' An empty name makes the open path show the file dialog, and False means a full open
        ' rather than a merge.
        OpenAFileIfNotTrialmode("", False)
    End Sub


End Class
