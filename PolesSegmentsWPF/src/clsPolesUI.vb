' Supports the poles grid of a profile: it fills combo lists from the selected working sets and
' reacts to edits in the shared pole table dt_profpoles. On those edits it validates the row,
' recomputes easting and northing, fills in length and diameter, renames the pole and signals a
' redraw. It opens, stores and exports tipload data per pole through ExternalTiploads, which is
' keyed by pole ID, and it builds the tipload result text. It also moves attachment and
' construction heights when a pole's height or a construction changes. Setting ID_polesummary
' selects dr_CurrentPole, which most methods read, and the *OldValue fields must hold pre-edit
' values before the handlers that compare against them run.
Option Compare Text

Imports Structures
Imports PnWModel
Imports PnWModel.DataTablesFunctions
Imports PNWCommon
Imports ProfileFunctions
Imports WPFCustom
Imports System.IO
Imports System.Text
Imports System.Windows.Controls
Imports Microsoft.Win32

Public Class clsPolesUI
    ''' <summary>
    ''' Provides the working-set queries used by the four list builders below.
    ''' </summary>
    Private dtFunctions As New PnWModel.DataTablesFunctions
    ''' <summary>
    ''' Raised only from PoleRowChanged, and only while JustDrawing is False.
    ''' </summary>
    Friend Event RedrawNow()
    Friend mWorkingSetsSelected As List(Of String)
    ''' <summary>
    ''' Points at the pole row whose ID matches ID_polesummary, or Nothing when there is no match;
    ''' the tipload and construction methods read it.
    ''' </summary>
    Friend Property dr_CurrentPole As DataRow
    ''' <summary>
    ''' Pole height above ground before the latest structure change; DoStru saves it. AdjustHeights
    ''' shifts attachments by the new height minus this, and a value of 0 stops CheckForAdjustHt
    ''' from offering the shift.
    ''' </summary>
    Friend HtOldValue As Single
    Friend IDoldValue As String
    Friend OldChainage As Single
    Friend ConstrOldValue As String
    Private _ID_polesummary As String
    ''' <summary>
    ''' Setting the ID also reselects dr_CurrentPole, so callers change the current pole through
    ''' this property rather than the field.
    ''' </summary>
    Public Property ID_polesummary As String
        Get
            Return _ID_polesummary
        End Get
        Set(ByVal value As String)
            _ID_polesummary = value
            ' The match uses the VB = operator under Option Compare Text, so "p1" finds a row with
            ' ID "P1"; when IDs differ only by case, the first row found wins.
            Dim childRows = (From record In dt_profpoles Where record.Field(Of String)("ID") = value Select record)
            If childRows.Count >= 1 Then
                dr_CurrentPole = childRows(0)
            Else
                dr_CurrentPole = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' These lists are rebuilt in place by the ListOf functions, so any control bound to the
    ''' returned instance sees the refresh.
    ''' </summary>
    Friend lstPoleTypes As New List(Of String)
    Friend lstPlantTypes As New List(Of String)
    Friend lstStayTypes As New List(Of String)
    ''' <summary>
    ''' Both are reset before the tipload window opens and set from it after it closes.
    ''' </summary>
    Friend TipResultString As String
    Friend ExternalTipload As Boolean

    ''' <summary>
    ''' Builds the pole-type combo source with a leading blank entry so the combo can show no
    ''' selection; for example, query results A, B give "", A, B. If the query throws, a message is
    ''' shown and the function returns Nothing.
    ''' </summary>
    Function ListOfPoleTypes() As List(Of String)
        Try
            Dim lstTemp As New List(Of String)
            'first get from actual pole details to reflect any new Structures added to the StructuresDB
            lstTemp = dtFunctions.GetListOfPoleTypes(mWorkingSetsSelected)
            ' Cleared rather than replaced so the same list object is returned each time;
            ' InsertPoleTypesByFilter later appends to this same object.
            lstPoleTypes.Clear()
            lstPoleTypes.Add("")
            For Each s In lstTemp
                lstPoleTypes.Add(s)
            Next

            Return lstPoleTypes

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function


    ''' <summary>
    ''' Same pattern as ListOfPoleTypes, applied to plant types and lstPlantTypes.
    ''' </summary>
    Function ListOfPlantTypes() As List(Of String)
        Try
            Dim lstTemp As New List(Of String)
            'first get from actual pole details to reflect any new Structures added to the StructuresDB PnWModel.
            lstTemp = dtFunctions.GetListOfPlant(mWorkingSetsSelected)
            lstPlantTypes.Clear()
            lstPlantTypes.Add("")
            For Each s In lstTemp
                lstPlantTypes.Add(s)
            Next

            Return lstPlantTypes

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as ListOfPoleTypes, applied to stay types and lstStayTypes.
    ''' </summary>
    Function ListOfStayTypes() As List(Of String)
        Try
            Dim lstTemp As New List(Of String)
            'first get from actual pole details to reflect any new Structures added to the StructuresDB 
            lstTemp = dtFunctions.GetListOfStays(mWorkingSetsSelected)
            lstStayTypes.Clear()
            lstStayTypes.Add("")
            For Each s In lstTemp
                lstStayTypes.Add(s)
            Next

            Return lstStayTypes

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function


    ''' <summary>
    ''' Unlike the three lists above, this builds a new list on every call and keeps no copy in a
    ''' field.
    ''' </summary>
    Function SetSourceForConstructionsCombo() As List(Of String)
        Try
            Dim Temp As New List(Of String)

            Temp = dtFunctions.GetListOfConstructions(mWorkingSetsSelected)

            Dim lstConstr As New List(Of String)

            lstConstr.Add("")
            For Each s In Temp
                lstConstr.Add(s)
            Next


            Return lstConstr

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Removes itself from RowChanged while RedrawNow runs, so edits that redraw handlers make to
    ''' dt_profpoles do not re-enter this handler, then reattaches.
    ''' </summary>
    Friend Sub PoleRowChanged(sender As Object, e As DataRowChangeEventArgs)
        Try
            RemoveHandler ProfileFunctions.modCommonStuff.dt_profpoles.RowChanged, AddressOf PoleRowChanged

            If JustDrawing = False Then RaiseEvent RedrawNow()

            AddHandler ProfileFunctions.modCommonStuff.dt_profpoles.RowChanged, AddressOf PoleRowChanged
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Validates and completes a pole row after it changes, unless the form is still loading.
    ''' Failing the ID or chainage check only shows a message; no derived columns are filled for
    ''' that row.
    ''' </summary>
    Friend Sub PoleRowChanged0(sender As Object, e As DataRowChangeEventArgs)
        Try
            Dim rw As DataRow = e.Row

            If FormLoading = False Then

                If IsDBNull(rw("id")) OrElse rw("id").ToString.Trim.Length = 0 Then
                    MsgBox("Insert a Pole ID", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)

                ElseIf IsDBNull(rw("distance")) OrElse rw("distance") < 0 Then
                    MsgBox("Insert a valid Chainage", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)

                Else
                    ' A chainage move within 0.05 is ignored. For example, old 100.00 to new
                    ' 100.04 keeps the coordinates, while 100.10 recomputes them from the ground
                    ' line.
                    If Math.Abs(rw("distance") - clsUI.OldChainage) > 0.05 Then
                        'changed chainage, therefore need to recalculate XY location
                        Dim XY As XY = GroundLine.GetENfromChainage(rw("distance"))
                        rw("easting") = XY.X
                        rw("northing") = XY.Y
                    End If


                    ' A blank length takes the height above ground, with nothing sunk; for
                    ' example, heightag 9.5 gives length 9.5 and sunk 0.
                    If IsDBNull(rw("length")) And IsDBNull(rw("heightag")) = False Then
                        rw("length") = rw("heightag")
                        rw("sunk") = 0
                    End If

                    ' A diameter is derived only for round pole structures, and only when no
                    ' diameter is set yet.
                    If IsDBNull(rw("diam")) And IsDBNull(rw("length")) = False Then
                        If IsPoleRound(rw("structure")) Then
                            rw("diam") = _apiModel.CalcAveDiam(rw("length"), "")
                        End If
                    End If
                End If

                ' The rename check sits outside the validation branches, so it runs whenever an
                ' old ID was recorded.
                If clsUI.IDoldValue <> "" Then 'this might appear confusing at first but it appears that when a pole type is selected, this row is entered twice
                    ' Under Option Compare Text this comparison ignores case, so changing "p1" to
                    ' "P1" does not trigger a rename.
                    If rw("id") <> clsUI.IDoldValue Then
                        Dim newID As String = rw("id")
                        RenamePole(newID, clsUI.IDoldValue)
                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Friend Sub PoleNewRow(sender As Object, e As DataTableNewRowEventArgs)
        Try
            Dim rw As DataRow = e.Row

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills in a missing gldiameter for round poles that have a length. Rows that already have a
    ''' diameter keep it.
    ''' </summary>
    Friend Sub SetupAveDiameters()
        Try
            For Each rw As DataRow In dt_profpoles.Rows
                If IsDBNull(rw("gldiameter")) AndAlso IsDBNull(rw("length")) = False Then
                    If IsPoleRound(rw("structure")) Then
                        rw("gldiameter") = _apiModel.CalcAveDiam(rw("length"), "")
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' New construction rows take the current pole as parent, so ID_polesummary must be set before
    ''' a row is added.
    ''' </summary>
    Friend Sub ConstructionNewRow(sender As Object, e As DataTableNewRowEventArgs)
        Try
            Dim rw As DataRow = e.Row
            'want to add pole here (the parent, primary key pole ID) because it has not been set because the row is not in the datagrid
            rw("pole") = ID_polesummary
            rw("New") = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the tipload window for the current pole. With bExternal, it uses the contents stored
    ''' in ExternalTiploads for the pole; otherwise it builds a stream from the pole row.
    ''' AboutToOpenTipload stays True for the duration.
    ''' </summary>
    Friend Sub OpenTipload(bExternal As Boolean)
        'now let's have a go at this code in tiploadmodule
        Try
            AboutToOpenTipload = True

            Dim ms As MemoryStream = Nothing

            If bExternal Then
                ' Stored contents that are empty are dropped from ExternalTiploads, and the window
                ' is opened on the pole's own data instead.
                Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(ExternalTiploads.Item(ID_polesummary).filecontents)
                ' An empty stored entry is removed, which leaves ms as Nothing so the fallback
                ' below builds the stream from the pole row.
                If Not bytes.Length > 0 Then
                    ExternalTiploads.Remove(ID_polesummary)
                Else
                    ms = New MemoryStream(bytes)
                End If
            End If
            If ms Is Nothing Then
                ' Loads the pole's tip data before the stream is created from the same row.
                LoadTipDataAndGetReport1(dr_CurrentPole, False)
                ms = CreateAtiploadStream(dr_CurrentPole)
            End If

            ConnectToTiploadModule_WPF(ms)

            AboutToOpenTipload = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Clears the flag even when an exception interrupts the steps above.
            AboutToOpenTipload = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the tipload window modally. If the user saves back to the profiler, the saved stream
    ''' is stored for the current pole and ExternalTipload is set to True. TipResultString is then
    ''' taken from the window.
    ''' </summary>
    Private Sub ConnectToTiploadModule_WPF(txw As MemoryStream)
        Try
            TipResultString = ""
            ExternalTipload = False
            ' Rewinds the stream, since it may have just been written and would otherwise be read
            ' from its end.
            txw.Position = 0
            Dim TWin As New TiploadModuleWPF.TiploadMainWindow(_apiModel)
            TWin.OpenedFromProfilePoles = True
            TWin.OpenTiploadFile(txw, False)
            TWin.ShowDialog()

            If TWin.UserCLickedSaveDatatoProfiler Then
                ExternalTipload = True
                UserSavedTipload(TWin.SavedStream)
            End If

            TipResultString = TWin.TipResult

            TWin = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the stream under the current ID_polesummary, which overwrites what OpenTipload reads
    ''' for this pole next time.
    ''' </summary>
    Private Sub UserSavedTipload(_ms2 As MemoryStream)
        Try
            SaveToExternalTiploadsCollection(_ms2, ID_polesummary)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the current pole's tipload to a .pnwx file. It uses the stored external contents if
    ''' any exist, and otherwise builds fresh contents from the pole row.
    ''' </summary>
    Friend Sub SaveTipload()
        Try
            Dim outputStream As MemoryStream
            If ExternalTiploads.Contains(dr_CurrentPole("id")) Then

                Dim SavedXMLfile As XMLfilecontents = ExternalTiploads.Item(dr_CurrentPole("id"))
                Dim s As String = SavedXMLfile.filecontents
                outputStream = New MemoryStream
                ' Encodes as UTF-8 without a byte-order mark. The writer is flushed but not
                ' disposed, because disposing it would also close outputStream before the copy.
                Dim writer As New StreamWriter(outputStream, New UTF8Encoding(False))
                writer.Write(s)
                writer.Flush()

            Else
                outputStream = CreateAtiploadStream(dr_CurrentPole)
            End If

            Dim sdlg As New SaveFileDialog
            sdlg.Filter = "PnW7 file|*.pnwx"
            ' Cancelling returns before any file is created.
            If sdlg.ShowDialog() <> True Then Exit Sub
            Dim FilePathandName As String = sdlg.FileName
            ' FileMode.Create overwrites an existing file of the same name.
            Dim filOut As New FileStream(FilePathandName, FileMode.Create)

            ' Rewinds the stream, since both branches above may leave its position at the end.
            outputStream.Position = 0
            outputStream.CopyTo(filOut)
            filOut.Flush()
            filOut.Close()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a flag saying whether a computed result is available, together with an HTML fragment
    ''' for display. There are three cases: stress-strain mode gives (False, ""), an internal
    ''' calculation gives (True, result HTML), and an external calculation gives (False, note plus
    ''' stored result).
    ''' </summary>
    Friend Function LoadTiploadResults() As (ResultCopied As Boolean, ResulText As String)
        Try
            'now populate results
            Dim TipResult As String = ""
            Dim TipResultAvail As Boolean = False
            Dim TipDisplay As String = ""
            If clspnwmodel.StressStrain Then
                TipDisplay = ""
                TipResultAvail = False

            ElseIf Not dr_CurrentPole("externalTiploadCalc") Then

                TipResult = GetTiploadResult_New_WPF(dr_CurrentPole, "").Item1

                ' Line breaks become HTML breaks so the multi-line result renders in the display
                ' control.
                TipResult = TipResult.Replace(vbCrLf, "<br>")

                ' Only this exact warning text is coloured red; other text passes through
                ' unchanged.
                TipResult = TipResult.Replace("* Cct over tension limit *", "<font style='color:red'>* Cct over tension limit *</font>")

                TipDisplay = "<font style='font-size:x-small'>" + TipResult + "</font>"
                TipResultAvail = True

            Else
                'external tipload - don't need to populate string of tip results

                TipResult = GetTiploadResult_ExistingExternal_WPF(ID_polesummary, "").Item1
                TipResult = TipResult.Replace(vbCrLf, "<br>")

                TipDisplay = "<font style='font-size:x-small'>Tipload has been calculated externally.<br>" + TipResult + "</font>"
                TipResultAvail = False

            End If

            Return (TipResultAvail, TipDisplay)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return (False, "")
        End Try
    End Function

    ''' <summary>
    ''' Returns True if the pole has any included attachment-point rows, and otherwise checks for
    ''' construction rows. Single quotes are doubled for the filter expression, so an ID P'1 becomes
    ''' 'P''1'.
    ''' </summary>
    Friend Function ThereAreCCTS_andor_Constru(poleID As String) As Boolean
        Try
            Dim rows() As DataRow = dt_seg_attpt.Select("include AND id='" + Replace(poleID, "'", "''") + "'")

            If rows.Count > 0 Then
                Return True
            Else
                rows = dt_constr.Select("pole='" + Replace(poleID, "'", "''") + "'")
                If rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shifts every non-null attachment height on the pole by the height change, rounded to 3
    ''' decimals. For example, a pole going from 10.0 to 11.5 moves attht 8.2 to 9.7. Both
    ''' attachment points and constructions are moved.
    ''' </summary>
    Friend Sub AdjustHeights(ID As Object, NewHt As Single)
        Dim HtDiff As Single = NewHt - HtOldValue
        Dim rows() As DataRow = dt_seg_attpt.Select("id='" + Replace(ID.ToString, "'", "''") + "'")
        If rows.Count > 0 Then
            For Each rw As DataRow In rows
                rw.BeginEdit()
                If Not IsDBNull(rw("attht")) Then rw("attht") = Math.Round(rw("attht") + HtDiff, 3)
                rw.EndEdit()
            Next
        End If

        rows = dt_constr.Select("pole='" + Replace(ID.ToString, "'", "''") + "'")
        If rows.Count > 0 Then
            For Each rw As DataRow In rows
                rw.BeginEdit()
                If Not IsDBNull(rw("attht")) Then rw("attht") = Math.Round(rw("attht") + HtDiff, 3)
                rw.EndEdit()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Asks only when the pole has circuits or constructions, had a positive previous height and
    ''' that height actually changed. It returns True whenever the question was asked, whatever the
    ''' answer.
    ''' </summary>
    Friend Function CheckForAdjustHt(ID As Object, NewHt As Single) As Boolean
        If Not IsNothing(ID) AndAlso ThereAreCCTS_andor_Constru(ID.ToString) AndAlso HtOldValue > 0 AndAlso NewHt <> HtOldValue Then
            Dim answer As MsgBoxResult = MsgBox("Do you want to adjust conductor attachment heights on this pole?", MsgBoxStyle.YesNo, "Attachment heights")
            If answer = MsgBoxResult.Yes Then
                AdjustHeights(ID, NewHt)
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies a structure's default height, length, sunk depth and diameter to the row. It skips a
    ''' blank structure and "User Defined"; under Option Compare Text, "user defined" is skipped
    ''' too.
    ''' </summary>
    Friend Sub DoStru(ByRef rw As DataRow)
        Try
            Dim StruName As String = rw("structure") & ""
            If StruName.Length > 0 And StruName <> "User Defined" Then
                Dim SP As StructParameters
                Dim ret = PnWModel.DataTablesFunctions.GetPoleStructure(StruName, False)
                SP = ret.Item1.Value

                If Not IsDBNull(rw("heightag")) Then
                    ' Saves the pre-change height before the default overwrites it, so a later
                    ' CheckForAdjustHt can shift attachments by the difference.
                    HtOldValue = rw("heightag")
                Else
                    HtOldValue = 0
                End If

                rw("heightag") = SP.defHeight
                rw("length") = SP.defLength
                rw("sunk") = SP.defSunk1
                ' Only structures with geometry get an average diameter; any other structure has
                ' its diameter cleared.
                If SP.geometry Then
                    rw("diam") = SP.diamAvLong
                Else
                    rw("diam") = DBNull.Value
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Finalises an edited construction row by setting the description "code (unique)" and copying
    ''' attachment height and outreach from ConstrDB. For example, code X with unique 3 gives "X
    ''' (3)".
    ''' </summary>
    Friend Sub ConstructionRowFinalise(ByRef rw As DataGridRow)
        Try
            rw.Item("descr") = rw.Item("code") & " (" & rw.Item("unique").ToString & ")"

            Dim Constr As aConstr = ConstrDB.Item(rw.Item("code"))
            rw.Item("attachht") = Constr.attachHt
            rw.Item("attachoutreach") = Constr.attachOutreach

            ' Builds one attachment-order number per outreach entry; for example, "0.3;0.5;0.7"
            ' gives "1;2;3". An empty outreach still splits into one entry, giving "1".
            Dim Outreaches() As String = Constr.attachOutreach.Split(";"c)
            Dim NumAttach As Short = Outreaches.Length
            Dim AttachOrder As String = ""
            For i As Short = 1 To NumAttach
                AttachOrder = AttachOrder & i.ToString & ";"
            Next
            ' Removes the trailing semicolon left by the loop.
            rw.Item("attachorder") = AttachOrder.Substring(0, AttachOrder.Length - 1)

            ' Attachment rows still reference the old description, so they are renamed first.
            ' ConstrOldValue is updated only after that, because the rename looks rows up by the
            ' old value.
            If rw.Item("descr") <> clsUI.ConstrOldValue Then
                EditPoleConstructionDescr(rw.Item("descr"))
                ConstrOldValue = rw.Item("descr")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Repoints every attachment-point row whose constr equals ConstrOldValue to the new
    ''' description.
    ''' </summary>
    Private Sub EditPoleConstructionDescr(NewValue As String)
        Try
            Dim rows() As DataRow = dt_seg_attpt.Select("constr='" + Replace(ConstrOldValue, "'", "''") + "'")
            For Each rw As DataRow In rows
                rw.BeginEdit()
                rw("constr") = NewValue
                rw.EndEdit()
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the nominal voltage from ConstrDB and rebuilds the description. A missing or
    ''' non-positive attachment height defaults to the current pole's height minus the
    ''' construction's reference value, rounded to 2 decimals; for example, 11.0 - 1.25 gives 9.75.
    ''' </summary>
    Friend Sub UpdateConstructionDetails(rw As DataRow)
        Try
            Dim Constr As aConstr = ConstrDB.Item(rw("code"))
            rw("voltage") = Constr.nomVoltLL
            If IsDBNull(rw("attht")) OrElse rw("attht") <= 0 Then
                rw("attht") = Math.Round(clsUI.dr_CurrentPole("heightag") - Constr.refDBT, 2)
            End If
            rw("descr") = rw("code") & " (" & rw("unique").ToString & ")"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Walks adjacent construction pairs in view order. Wherever a spacing rule exists for the
    ''' upper and lower codes, the lower row's height is set to the upper row's height minus the
    ''' spacing.
    ''' </summary>
    Friend Sub ApplySpacingRules()
        Try
            Dim SuperCode As String
            Dim SubCode As String
            If dv_constructions.Count > 1 Then
                Dim i As Short
                Dim Spacing As Single
                Dim UpperRow, LowerRow As DataRowView
                ' The lower row is updated before it becomes the upper row of the next pair, so
                ' spacings chain down. For example, a top at 10.0 with spacings 0.6 and 0.9 gives
                ' 9.4, then 8.5. Pairs without a rule keep their heights and break the chain.
                For i = 0 To dv_constructions.Count - 2
                    UpperRow = dv_constructions(i)
                    LowerRow = dv_constructions(i + 1)
                    SuperCode = UpperRow("code")
                    SubCode = LowerRow("code")
                    Dim Rules = From rec In dtConstrRules Where rec.Field(Of String)("supercct") = SuperCode And rec.Field(Of String)("subcct") = SubCode Select rec
                    If Rules.Count > 0 Then
                        Spacing = Rules(0)("spacing")
                        LowerRow("attht") = Math.Round(UpperRow("attht") - Spacing, 3)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Appends structure codes from both structure collections to lstPoleTypes. A blank wsf takes
    ''' every set; otherwise only the matching set is used, compared case-insensitively under Option
    ''' Compare Text.
    ''' </summary>
    Friend Sub InsertPoleTypesByFilter(wsf As String)
        Try
            For Each StructColl As Collection In {StructuresDB_orig, StructuresDB_temp_orig}
                For Each SP As StructParameters In StructColl
                    If wsf = "" OrElse SP.setName = wsf Then
                        ' Duplicates are skipped ignoring case, so codes already listed, including
                        ' the leading blank entry, keep their positions, and new codes go at the
                        ' end.
                        If Not lstPoleTypes.Contains(SP.code, StringComparer.OrdinalIgnoreCase) Then
                            lstPoleTypes.Add(SP.code)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
