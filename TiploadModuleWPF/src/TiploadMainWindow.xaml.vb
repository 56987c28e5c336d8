' Drives the tipload window: a circuit grid (GridCCTs) bound to the model's circuit table, linked
' length, sunk and height boxes, load selection, reports and a file preview pane. Double-click
' helpers send the current grid row to external calculators and write the results back into that
' row. The MES helper uses a dialog; the tension helper also caches its XML result in
' ClsModel.TipXML under the circuit ID. Menu handlers stage state before acting: copy and mirror
' set SelectedRow before DuplicateRow, and save-to-profile stores the model stream and sets a flag
' before closing, after which the Closed handler writes the selected loads. Nearly every handler
' catches exceptions and shows them in a message box titled with the method name.
Option Compare Text

Imports System.Windows
Imports System.Windows.Controls
Imports System.IO
Imports TiploadModel.clsTiploadModel
Imports PnWModel.Temperatures

Imports System.Windows.Input
Imports System.Windows.Media

Imports System.Reflection
Imports System.Windows.Controls.Primitives
Imports PnWModel
Imports TiploadModel

Imports PnWModel.clsMisc
Imports PnWModel.clspnwmodel


Partial Public Class TiploadMainWindow
    Inherits Window

    ''' <summary>
    ''' Load list read when the window closes; each row supplies an option section name
    ''' ("loadininini") and its "include" value.
    ''' </summary>
    Private dt_LoadGrid As New DataTable
    ''' <summary>
    ''' Model contents captured by mnuSave2Profile_Click; set together with the flag below just
    ''' before Close, so both describe how the window was left.
    ''' </summary>
    Private mSavedStream As MemoryStream
    Private mUserCLickedSaveDatatoProfiler As Boolean
    ''' <summary>
    ''' Row that DuplicateRow copies; the copy and mirror menu handlers must assign it before
    ''' calling DuplicateRow.
    ''' </summary>
    Private SelectedRow As DataRow
    ''' <summary>
    ''' View whose RowFilter the show and hide menu items switch between all rows and only included
    ''' rows.
    ''' </summary>
    Private dvCCTsGrid As New DataView

    ''' <summary>
    ''' Seeds the modal MEScalc dialog with the current row's "mes" value and writes the dialog's
    ''' value back only after it closes. It then moves the grid's current column to index 7. With no
    ''' current item the late-bound access throws, and the error is reported.
    ''' </summary>
    Private Sub DoubleClickInMES()
        Try
            Dim f As New MEScalc.MEScalc
            f.MES = GridCCTs.CurrentItem.item("mes")
            f.ShowDialog()
            GridCCTs.CurrentItem.item("mes") = f.MES
            GridCCTs.CurrentColumn = Me.GridCCTs.Columns(7)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless UsingStressStrainModule is set; otherwise it runs clsCT1 on the current
    ''' row and copies conductor, tension, weight and diam back into it.
    ''' </summary>
    Private Sub DoubleClickInTensvalue()
        Try
            If UsingStressStrainModule Then
                Dim aDataRow As DataRow = CType(Me.GridCCTs.CurrentItem, DataRowView).Row
                Dim ID As String

                ' Because of Option Compare Text this check is case-insensitive. If the user
                ' cancels the prompt, InputBox returns "", the row keeps no ID, and "" is still
                ' used as the TipXML key below.
                If IsDBNull(aDataRow.Item("circuit id")) OrElse aDataRow.Item("circuit id") = "" Then
                    ID = InputBox("Enter a unique ID for this circuit", "ID", "")
                    If ID <> "" Then aDataRow.Item("circuit id") = ID
                Else
                    ID = aDataRow.Item("circuit id")
                End If

                Dim ct = New clsCTConn.clsCT1(GlobalProperties.Trialmode, api) With {.MES = aDataRow.Item("MES")}
                With ct
                    .InclinedFt = aDataRow.Item("vertical")
                    .DefCond = aDataRow.Item("conductor")
                    .UseForTipload = True
                    ' Passes in the XML stored earlier for this circuit, so the calculation starts
                    ' from the earlier result rather than from defaults.
                    If ClsModel.TipXML.Contains(ID) Then .XMLcontents = ClsModel.TipXML.Item(ID).filecontents
                    .DoCalcs(True)
                    Dim condDict = New Dictionary(Of String, Object)
                    ' Replaces the new empty dictionary with the one from Temp_Tens. When that is
                    ' Nothing the sub exits with the row unchanged, apart from any circuit ID
                    ' written above.
                    condDict = .Temp_Tens
                    If IsNothing(condDict) Then Exit Sub
                    aDataRow.Item("conductor") = condDict("condcode").ToString.ToUpper
                    Dim i As Int16 = 0
                    Dim weight As Single
                    Dim diam As Single
                    ' Every entry other than condcode and descript overwrites tensvalue, weight
                    ' and diam, so with several entries the last one enumerated wins. For example,
                    ' with keys condcode, descript and one temperature entry, the row takes that
                    ' entry's tension.
                    For Each key As KeyValuePair(Of String, Object) In condDict
                        Select Case key.Key
                            Case "condcode", "descript" 'ignore these
                            Case Else
                                aDataRow.Item("tensvalue") = key.Value.tension
                                weight = key.Value.weight
                                diam = key.Value.diam
                        End Select
                    Next
                    ' Dictionary.Add throws if "weight" or "diam" is already a key. The exception
                    ' is then reported, with tensvalue and conductor already written to the row.
                    condDict.Add("weight", weight)
                    condDict.Add("diam", diam)
                    aDataRow.Item("weight") = weight
                    aDataRow.Item("diam") = diam
                    Dim XMLstring As String = .XMLcontents

                    Dim item As New XMLfilecontents With {.ID = ID, .filecontents = XMLstring, .aDict = condDict}
                    ' Removes the old entry before adding, so each ID has one cached entry and Add
                    ' never meets an existing key.
                    If ClsModel.TipXML.Contains(ID) Then ClsModel.TipXML.Remove(ID)
                    ClsModel.TipXML.Add(item, ID)

                End With

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a text box into a TxtBool. Empty or unparsable text gives ValidSingle False with
    ''' ToSingle left at its default. For example, "2.5" gives True and 2.5, and "abc" gives False.
    ''' </summary>
    Private Function ToSingle(ByVal txt As TextBox) As TxtBool
        Try
            Dim s As String = txt.Text
            If s Is Nothing Then s = ""
            Dim res As TxtBool
            If s = "" Then
                res.ValidSingle = False
            ElseIf s = "0" Then
                res.ValidSingle = True
                res.ToSingle = 0
            Else
                Dim Value As Single
                ' Single.TryParse uses the current culture, so the decimal separator follows the
                ' user's regional settings.
                If Single.TryParse(s, Value) Then
                    res.ValidSingle = True
                    res.ToSingle = Value
                Else
                    res.ValidSingle = False
                End If
            End If
            Return res
        Catch ex As Exception
            ' Any exception yields an invalid result rather than propagating.
            Dim res As TxtBool
            res.ValidSingle = False
            Return res
        End Try
    End Function


    Private Sub mnuClose_Click(sender As Object, e As RoutedEventArgs) Handles mnuClose.Click, mnuClose2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' SavetoStream runs before the flag is set. If it throws, the window stays open and the flag
    ''' stays False. On success, Close also triggers TiploadMain_Closed and SaveSelectedLoads.
    ''' </summary>
    Private Sub mnuSave2Profile_Click(sender As Object, e As RoutedEventArgs) Handles mnuSave2Profile.Click
        Try
            ' The new MemoryStream is discarded at once; the stream returned by SavetoStream is
            ' what gets stored.
            Dim mstream As New MemoryStream
            mstream = ClsModel.SavetoStream
            mSavedStream = mstream
            mUserCLickedSaveDatatoProfiler = True
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub GridCCTs_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles GridCCTs.MouseRightButtonUp
        Try
            Dim d As Dictionary(Of String, String)
            d = New Dictionary(Of String, String)
            Dim clsWPFcommon As New WPFcommon.clsWPFcommon
            d = clsWPFcommon.GetRowColValue(e)
            ' The copy or mirror menu opens only when GetRowColValue returns a dictionary for the
            ' clicked position.
            If Not d Is Nothing Then
                Dim r As Int16 = d("row")
                Dim cm As ContextMenu = Me.FindResource("cmCopyRows")
                cm.PlacementTarget = sender
                cm.IsOpen = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every column except "unique" into a new dt_Tip row, so the copy keeps NewRow's
    ''' default for that column instead of the original's value. bMirror is passed on to
    ''' ClsModel.AddRow unchanged.
    ''' </summary>
    Private Sub DuplicateRow(ByVal bMirror As Boolean)
        Try
            Dim newrow As DataRow = ClsModel.dt_Tip.NewRow
            Dim oldItemArray() As Object = SelectedRow.ItemArray
            For i = 0 To oldItemArray.Length - 1
                If i <> ClsModel.dt_Tip.Columns("unique").Ordinal Then
                    newrow(i) = oldItemArray(i)
                End If
            Next
            ' For example, "C1" becomes "C1_2", and copying that row again gives "C1_2_2".
            newrow("circuit id") = newrow("circuit id") & "_2"
            ClsModel.AddRow(newrow, bMirror)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Duplicates the selected row with the mirror flag off; with no selection the late-bound .row
    ''' access throws and is reported.
    ''' </summary>
    Private Sub mnuCopyRow_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim row As DataRow = GridCCTs.SelectedItem.row

            SelectedRow = row
            DuplicateRow(False)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the copy handler except the duplicate is added with the mirror flag set.
    ''' </summary>
    Private Sub mnuMirrorRow_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim row As DataRow = GridCCTs.SelectedItem.row

            SelectedRow = row
            DuplicateRow(True)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub GridCCTs_RowEditEnding(sender As Object, e As DataGridRowEditEndingEventArgs) Handles GridCCTs.RowEditEnding
        Try
            Debug.Print("GridCCTs_RowEditEnding")
            ' Cancelling keeps the row in edit mode, so an unknown conductor code cannot be
            ' committed.
            If Not CondIsValid(e.Row) Then
                MsgBox("Invalid Conductor Code", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Tipload")
                e.Cancel = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' DataGridRow.Item is the bound data item, read late-bound by column name. The code is
    ''' upper-cased before the CondsDB lookup. Any error returns False, which also cancels the edit.
    ''' </summary>
    Private Function CondIsValid(ByVal aRow As DataGridRow) As Boolean
        Try
            Dim aCondid As String = aRow.Item("Conductor").ToString.ToUpper
            Return ClsModel.CondsDB.Contains(aCondid)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' The three boxes keep height = length − sunk. Each handler detaches the other two boxes'
    ''' handlers while it writes, so setting Text in code does not start a chain of recalculations.
    ''' For example, length 12 and sunk 1.8 give height 10.2, rounded to 3 decimals.
    ''' </summary>
    Private Sub txtSunk_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            RemoveHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
            RemoveHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
            If ToSingle(txtSunk).ValidSingle Then
                If ToSingle(txtLen).ValidSingle Then
                    txtHt.Text = Math.Round(ToSingle(txtLen).ToSingle - ToSingle(txtSunk).ToSingle, 3)
                End If
            End If
            AddHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
            AddHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Editing height recalculates sunk as length − height; for example, length 12 and height 10
    ''' give sunk 2.
    ''' </summary>
    Private Sub txtHt_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            RemoveHandler txtSunk.TextChanged, AddressOf txtSunk_TextChanged
            RemoveHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
            If ToSingle(txtHt).ValidSingle Then
                If ToSingle(txtLen).ValidSingle Then
                    txtSunk.Text = Math.Round(ToSingle(txtLen).ToSingle - ToSingle(txtHt).ToSingle, 3)
                End If
            End If
            AddHandler txtSunk.TextChanged, AddressOf txtSunk_TextChanged
            AddHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Editing length keeps sunk fixed and recalculates height; this needs both sunk and length to
    ''' parse.
    ''' </summary>
    Private Sub txtLen_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            RemoveHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
            RemoveHandler txtSunk.TextChanged, AddressOf txtSunk_TextChanged
            If ToSingle(txtSunk).ValidSingle Then
                If ToSingle(txtLen).ValidSingle Then
                    txtHt.Text = Math.Round(ToSingle(txtLen).ToSingle - ToSingle(txtSunk).ToSingle, 3)
                End If
            End If
            AddHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
            AddHandler txtSunk.TextChanged, AddressOf txtSunk_TextChanged
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub TiploadMain_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        OpenForms.Remove(Me)
        ' Runs on every close, including the close after save-to-profile, so the load selections
        ' are always written.
        SaveSelectedLoads()
    End Sub

    Private Sub SaveSelectedLoads()
        Try
            ' Skipped when the licence option is ShowDiagram; 0 is the default when the option is
            ' missing.
            If GetPnWOpt("misc", "licencetype", 0) <> clsMisc.eLicencetype.ShowDiagram Then
                Dim s As String
                Dim dr As DataRow
                For i As Int16 = 0 To dt_LoadGrid.Rows.Count - 1
                    dr = dt_LoadGrid.Rows(i)
                    s = dr.Item("loadininini")
                    ' Writes each load's include value as the "selected" option in the section
                    ' named by that row's key. LoadOpts then reloads the options into api.
                    SetPnWOpt(s, "selected", dr.Item("include"))
                Next
                api.LoadOpts()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub mnuShowIncluded_Click(sender As Object, e As RoutedEventArgs)
        Try
            dvCCTsGrid.RowFilter = ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    Private Sub mnuHideIncluded_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Keeps only rows whose Include column equals True.
            dvCCTsGrid.RowFilter = "Include = 'True'"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub ChangeHeights()
        Try
            If ToSingle(txtHt).ValidSingle Then
                ' Passes the change from the stored OldHt; for example, a new height of 11 and
                ' OldHt 10 pass 1. Invalid text passes nothing.
                ChangeHts(ToSingle(txtHt).ToSingle - ClsModel.OldHt)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    Private Sub mnuClear_Click(sender As Object, e As RoutedEventArgs) Handles mnuClear.Click
        Clear()
    End Sub

    Private Sub Label_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            ChangePoleTypeFilter()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try of its own; exceptions reach Label_MouseDoubleClick's handler. The combo is
    ''' emptied before the dialog and refilled from the chosen filter name.
    ''' </summary>
    Private Sub ChangePoleTypeFilter()
        'filter pole type to only show entries in the current filter
        cmbPoleType.Items.Clear()

        Dim f As New SetFilter.FilterNameWindow(api)
        f.ShowDialog()
        LoadPoleTypeCombo(f.FilterName)

        f = Nothing

    End Sub

    Private Sub StackPanel_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
    End Sub


    Private Sub MnuFullReport_Click(sender As Object, e As RoutedEventArgs) Handles mnuFullReport.Click

        Try
            Dim aFullReport As FullReport = New FullReport(ClsModel.FullReport)
            ' LoadNames is indexed from 1 to Count, as with a one-based collection.
            For i As Integer = 1 To ClsModel.LoadNames.Count
                aFullReport.cmbLoads.Items.Add(ClsModel.LoadNames.Item(i))
            Next
            Dim d As Dictionary(Of String, Object)
            ' Adds two entries per circuit result: the "xarmloads" table under its key and the
            ' "worst dir" text under key & "_worst_dir". For example, "C1" gives "C1" and
            ' "C1_worst_dir".
            For Each kvps As KeyValuePair(Of String, Object) In ClsModel.ResultsAll
                d = kvps.Value
                aFullReport.CCTloads.Add(kvps.Key, CType(d("xarmloads"), DataTable))
                aFullReport.CCTloads.Add(kvps.Key & "_worst_dir", d("worst dir").ToString)
            Next
            aFullReport.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub columnHeader_Click(sender As Object, e As RoutedEventArgs)
        Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub BtnSelectFile_Click(sender As Object, e As RoutedEventArgs) Handles btnSelectFile.Click

        Try
            Dim dlg = New Microsoft.Win32.OpenFileDialog
            With dlg
                .Title = "Select File"
                .CheckFileExists = True
                .FileName = ""
                .Filter = "Picture file|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif|PDF|*.pdf|All files|*.*"
                ' ShowDialog returns a nullable Boolean; a cancelled dialog leaves the text
                ' unchanged. Setting the text triggers the preview in TxtFileName_TextChanged.
                If .ShowDialog Then
                    txtFileName.Text = .FileName
                End If

            End With


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnClearFile_Click(sender As Object, e As RoutedEventArgs) Handles btnClearFile.Click
        txtFileName.Text = ""
    End Sub

    Private Sub TxtFileName_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtFileName.TextChanged
        Try
            ' Cleared first, so a missing or non-picture file leaves the preview empty.
            imgFile.Source = Nothing

            Dim s As String = ""
            ' The text may be a key in collImages that maps to a path; otherwise it is used as the
            ' path itself.
            If ClsModel.collImages.Contains(txtFileName.Text) Then
                s = ClsModel.collImages(txtFileName.Text)
            Else
                s = txtFileName.Text

            End If
            If File.Exists(s) Then
                Dim ext As String = System.IO.Path.GetExtension(s)
                ' Option Compare Text makes these matches case-insensitive, so ".JPG" also
                ' matches.
                Select Case ext
                    Case ".bmp", ".gif", ".jpg", ".jpeg", ".png"
                        imgFile.Source = New System.Windows.Media.Imaging.BitmapImage(New Uri(s, System.UriKind.Absolute))
                    Case ".pdf" 'a PDF file
                        Dim clspdfThumbNail As New PDFthumbnail.PDFthumbnail
                        ' Uses the temp file only for a unique name: the empty file is deleted,
                        ' and the thumbnail is written to the same name with ".jpg" added.
                        Dim tempName As String = Path.GetTempFileName
                        Dim outfilename As String = tempName & ".jpg"
                        File.Delete(tempName)
                        clspdfThumbNail.PDFThumbnail(s, outfilename)
                        Dim bmp As New System.Windows.Media.Imaging.BitmapImage
                        bmp.BeginInit()
                        ' OnLoad reads the whole image during EndInit, which lets the temporary
                        ' jpg be deleted right after it is shown.
                        bmp.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
                        bmp.UriSource = New Uri(outfilename, System.UriKind.Absolute)
                        bmp.EndInit()
                        imgFile.Source = bmp
                        File.Delete(outfilename)

                    Case Else   'None of the above: a non-picture file
                End Select

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "TxtPhoto")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the file shown in the preview with the default application for its type. It uses the
    ''' same collImages lookup as the preview, and does nothing if the file does not exist.
    ''' </summary>
    Private Sub ImgFile_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgFile.MouseUp

        Try
            Dim s As String = txtFileName.Text
            If ClsModel.collImages.Contains(s) Then s = ClsModel.collImages(s)
            If File.Exists(s) Then
                System.Diagnostics.Process.Start(s)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub MergeMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles MergeMenuItem.Click

        Try
            ' Calls the shared opener with an empty file name and True.
            OpenAFileIfNotTrialmode("", True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


End Class
