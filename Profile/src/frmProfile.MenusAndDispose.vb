' Menu, context-menu and timer handlers for the profile form, most of which hand off to shared
' routines working on module-level state such as the pole, segment and ground tables, ChosenPole,
' ChosenSeg and Line3rd, then redraw through RefreshProfile or DrawPic. Most handlers wrap their
' work in Try/Catch and show the exception message in a box captioned with the handler's own name.
' The attachment-heights window is kept as a single instance in frmAttHts and is listed in the
' shared OpenForms collection until its Closed event clears it. Closing the form raises
' ProfileIsClosed and clears ProfilerClass, and Dispose releases the designer components.
Imports System.Windows
Imports ProfileFunctions
Imports PNWCommon

Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click 'Saving op profile file
        Try
            ' Saving goes to the current SavedFileName only outside trial mode; in trial mode the
            ' user just gets a notice.
            If modVarious.TrialMode = False Then
                SaveFile(SavedFileName)
            Else
                MsgBox("This function is not available in Trial mode", vbInformation, "Trial")
            End If
        Catch ex As Exception
            ' The caption comes from reflection, so it reads as the handler name, e.g.
            ' "SaveToolStripMenuItem_Click".
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub InformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectInformationToolStripMenuItem.Click
        'Display information about project
        Dim InfoStr As String
        ' Rows.Count is assigned into Int16, so a table with more than 32767 rows raises an
        ' OverflowException, which the Catch below reports.
        Dim NumEls As Int16
        Try
            ' InfoStr starts as Nothing, which VB string concatenation treats as empty; each
            ' dictionary entry adds one "Key:  Value" line.
            For Each element As KeyValuePair(Of String, String) In FileInfoDict
                InfoStr &= element.Key & ":  " & element.Value & vbNewLine
            Next

            ' With 12 pole rows this adds "Numbers of elements:" and then "Poles:  12" on the next
            ' line.
            NumEls = dt_profpoles.Rows.Count
            InfoStr &= "Numbers of elements:" & vbNewLine & "Poles:  " & NumEls.ToString & vbNewLine
            NumEls = dt_segments.Rows.Count
            InfoStr &= "Circuit Segments:  " & NumEls.ToString & vbNewLine
            NumEls = dt_ground.Rows.Count
            InfoStr &= "Ground elements:  " & NumEls.ToString
            MsgBox("Project Information:" & vbNewLine & InfoStr, vbInformation, ProjTitle)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub AttachmentHeightsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AttachmentHeightsToolStripMenuItem.Click
        Try
            ' While a window already exists it is only focused, so repeated clicks never open a
            ' second copy.
            If Not IsNothing(frmAttHts) Then
                frmAttHts.Focus()
            Else
                ' The window gets the pole table and the segment attachment-point table from
                ' modProfile.
                frmAttHts = New AttHtsSummary.MainWindow(dt_profpoles, modProfile.dt_seg_attpt)
                PnWModel.clspnwmodel.OpenForms.Add(frmAttHts)
                ' The window is a WPF MainWindow shown modelessly from a Windows Forms app, and
                ' this call is needed so keyboard input reaches it.
                System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(frmAttHts)
                frmAttHts.Show()
                ' The Closed handler resets frmAttHts, so the next click builds a fresh window
                ' rather than focusing a closed one.
                AddHandler CType(frmAttHts, AttHtsSummary.MainWindow).Closed, AddressOf frmAttHtsClosed
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub frmAttHtsClosed(sender As Object, e As EventArgs)
        ' Removal has to come before the field is set to Nothing, because Remove needs the live
        ' instance to find it in OpenForms.
        PnWModel.clspnwmodel.OpenForms.Remove(frmAttHts)
        frmAttHts = Nothing
    End Sub

    Private Sub RemarksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemarksToolStripMenuItem.Click
        Dim f1 As frmText1
        Try
            ' The dialog starts with the current remarks, and after it closes theText is copied
            ' back whatever way the dialog was closed.
            f1 = New frmText1 With {.theText = ProjRemarks}
            f1.ShowDialog()
            ProjRemarks = f1.theText
            f1 = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub RenamePolesInSequenceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenamePolesInSequenceToolStripMenuItem.Click
        Try
            RenamePolesInSequence()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub DisplayTiploadsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisplayTiploadsToolStripMenuItem.Click
        PoleStuffMore.DisplayTiploadsSummary()
    End Sub

    Private Sub ConductorScheduleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConductorScheduleToolStripMenuItem.Click
        Conds2Excel()
    End Sub

    Private Sub PolePositionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PolePositionsToolStripMenuItem.Click
        PolesPositions2Excel()
    End Sub

    Private Sub DeleteAllSegmentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteAllSegmentsToolStripMenuItem.Click
        Dim ReturnVal As MsgBoxResult
        Try
            ' Only Yes goes on; both No and Cancel leave the segments untouched.
            ReturnVal = MsgBox("Are you sure you want to delete all segments?", vbYesNoCancel, "Delete")
            If ReturnVal <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            DeleteAllSegments()
            ' Passing Nothing and an empty string redraws the whole picture once the segments are
            ' gone.
            DrawPic(Nothing, "")
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportToolStripMenuItem.Click
        Try
            ' After the import, the title and the drawing are refreshed; any exception here is
            ' dropped without a message.
            ImportAsharedProfile()
            SetProjectTitle("", ProjTitle)
            DrawPic(Nothing, "")
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ShareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShareToolStripMenuItem.Click
        Try
            ShareProfile()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    Private Sub SelectLoadCasesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectLoadCasesToolStripMenuItem.Click
        ' The load-case dialog is modal, and its result is not read here.
        Dim f1 As New frmTipLoadCases
        f1.ShowDialog()
    End Sub

    Private Sub SetThirdClearanceLineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetThirdClearanceLineToolStripMenuItem.Click
        Try

            Dim oldval As Single = Line3rd
            ' The prompt shows the current height as its default. If Line3rd is 5 and the user
            ' enters 6.5, it becomes 6.5 and the profile is redrawn. Entering 0, -1, non-numeric
            ' text or cancelling (an empty string) changes nothing, and re-entering 5 skips the
            ' redraw.
            Dim ans As String = InputBox("Enter clearance height", "Third clearance line", Line3rd.ToString)
            Dim myval As Single
            If Single.TryParse(ans, myval) Then
                If myval > 0 Then
                    If myval <> oldval Then
                        Line3rd = myval
                        RefreshProfile("")
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub OffsetCurveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OffsetCurveToolStripMenuItem.Click
        Dim ans As String
        Dim myval As Single
        Try
            ' Unlike the third line, zero is accepted here to clear the offset, and negative
            ' values are not rejected; the value is applied to ChosenSeg.
            ans = InputBox("Enter offset distance. Positive is below curve." & vbNewLine & "Set to 0 to clear", "Offset clearance line")
            If Single.TryParse(ans, myval) Then
                SetOffsetClearanceForSegment(ChosenSeg, myval)
                RefreshProfile("")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ClearThirdClearanceLineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearThirdClearanceLineToolStripMenuItem.Click
        ' Zero stands for no third line, which is why the setter above refuses values that are not
        ' positive.
        Line3rd = 0
        RefreshProfile("")
    End Sub

    Private Sub ReportDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReportDetailsToolStripMenuItem.Click
        SetPrintSpanDetails(True)
    End Sub

    Private Sub OtherObjectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OtherObjectToolStripMenuItem.Click
        ' Each click opens a new, independent modeless frmObject.
        Dim f1 As New frmObject
        f1.Show()
    End Sub

    Private Sub DeletePoleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeletePoleToolStripMenuItem.Click
        Dim ReturnVal As MsgBoxResult
        Try
            ' The prompt names the currently chosen pole; as with segment deletion, only Yes goes
            ' on.
            ReturnVal = MsgBox("Are you sure you want to delete pole " & ChosenPole & "?", vbYesNoCancel, "Delete pole")
            If ReturnVal <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            DeletePole(ChosenPole)
            RefreshProfile("")
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub SnapPoleLeftToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SnapPoleLeftToolStripMenuItem.Click
        ' SnapPole returns whether anything moved, and the redraw happens only then; True snaps
        ' left and False snaps right.
        If SnapPole(ChosenPole, True) Then
            RefreshProfile("")
        End If

    End Sub

    Private Sub SnapPoleRightToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SnapPoleRightToolStripMenuItem.Click
        If SnapPole(ChosenPole, False) Then
            RefreshProfile("")
        End If
    End Sub


    Private Sub RetensionSpanToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RetensionfromRclickmenu.Click
        RetensionSpan()
    End Sub

    ''' <summary>
    ''' On each tick the "PDF report is generating" menu item toggles visibility, so it blinks until
    ''' modProfile.PDFreportFinished turns True; then the timer stops and the item stays hidden. Any
    ''' exception is ignored so the timer keeps running.
    ''' </summary>
    Private Sub tmrPDF_Tick(sender As Object, e As EventArgs) Handles tmrPDF.Tick
        Try
            If modProfile.PDFreportFinished = True Then
                tmrPDF.Stop()
                PDFReportIsGeneratingToolStripMenuItem.Visible = False
            Else
                PDFReportIsGeneratingToolStripMenuItem.Visible = Not PDFReportIsGeneratingToolStripMenuItem.Visible
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CircuitDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CircuitDetailsToolStripMenuItem.Click
        Try
            GenerateCCTdetailsExcel()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub mnuSagToMatch_Click(sender As Object, e As EventArgs) Handles mnuSagToMatch.Click
        Try
            ReTensionToMatchSag()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#Region "Event for closing of profile so other forms can close themselves"

    Private Sub frmProfile_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Other forms that subscribe to ProfileIsClosed can close themselves when the profile
        ' closes.
        RaiseEvent ProfileIsClosed()
    End Sub

    Private Sub frmProfile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Clearing ProfilerClass drops the shared reference to this profile once the form has
            ' closed.
            ProfilerClass = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose (disposing is True), and the
            ' Finally makes sure the base form is disposed even if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
