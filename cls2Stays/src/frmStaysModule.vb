' Works out stay-wire loads on a pole under a tip load in three layouts: two stays, one stay with
' a flexure point, and a sidewalk stay. Each layout reads its inputs from a panel, stores them in
' form-level fields, computes tensions and shows them in labels. Stay loads are also shown as a
' percentage of the breaking load of the conductor looked up by txtCode. PDF reports read those
' result labels back, so a calculation must run before its report. Option Compare Text makes the
' string comparisons below, such as control-name checks and Select Case, ignore case.
Option Compare Text

Imports System.Drawing.Printing
Imports System.IO
Imports PNWCommon
Imports PNWCommon.FlowStructures
Imports PNWReports.Structures
Imports PnWModel
Imports Structures

Public Class frmStaysModule
    ''' <summary>
    ''' Fields shared between the click handler and the calculation routines; they must be filled
    ''' before Calc_Twostays or Calc_Onestay runs, and GetAB reads Dir180 from here.
    ''' </summary>
    Dim Tipld As Single
    Dim TipDir As Single
    Dim TipHt As Single
    Dim Dir180 As Single
    Dim Dir1 As Single
    Dim Dir2 As Single
    Dim Att1 As Single
    Dim Att2 As Single
    Dim Ang1 As Single
    Dim Ang2 As Single
    ''' <summary>
    ''' Alpha and Beta angles for one stay, in radians, produced by GetAB and consumed by the radian
    ''' trig wrappers in Calc_Twostays.
    ''' </summary>
    Private Structure AlphaBeta
        Public Alpha As Single
        Public Beta As Single
    End Structure
    ''' <summary>
    ''' Pole strength values keyed by grade name, filled from the ini file at load and read by
    ''' Datalabel.
    ''' </summary>
    Dim Strengths As New Collection
    Dim CondSource As New AutoCompleteStringCollection()
    ''' <summary>
    ''' Conductor names keyed by conductor code; CondSource holds the same codes for txtCode's
    ''' autocomplete list.
    ''' </summary>
    Dim CondNames As New Collection

    ''' <summary>
    ''' Holds the conductor record from the most recent CondDB_orig lookup; each result or report
    ''' routine looks it up again before using it.
    ''' </summary>
    Dim aCond As CondParameters
    Dim RepCols() As Integer = {50, 50}

    ''' <summary>
    ''' Degree-based trig helpers: the argument is converted to radians first, so Tand(45) returns
    ''' 1.
    ''' </summary>
    Private Function Tand(S1 As Single) As Single
        Tand = Math.Tan(S1 * Math.PI / 180)
    End Function

    Private Function Sind(S1 As Single) As Single
        Sind = Math.Sin(S1 * Math.PI / 180)
    End Function
    Private Function Cosd(S1 As Single) As Single
        Cosd = Math.Cos(S1 * Math.PI / 180)
    End Function

    ''' <summary>
    ''' Radian-based wrappers. Inside this class, unqualified Sin, Cos and Tan calls resolve to
    ''' these, which is why Calc_Twostays can pass GetAB's radian angles to them directly.
    ''' </summary>
    Private Function Tan(S1 As Single) As Single
        Tan = Math.Tan(S1)
    End Function

    Private Function Sin(S1 As Single) As Single
        Sin = Math.Sin(S1)
    End Function
    Private Function Cos(S1 As Single) As Single
        Cos = Math.Cos(S1)
    End Function

    ''' <summary>
    ''' Two-stay calculation: checks that every text box in Panel1 except txtID is filled, converts
    ''' the inputs, checks the stay directions against the tip load, then calls Calc_Twostays.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' The loop variable is an Object, so name and text are read late-bound and work only
            ' because every item tested is a TextBox.
            For Each t1 In Panel1.Controls
                If TypeOf t1 Is TextBox Then
                    If t1.name = "txtID" Then Continue For
                    If t1.text = "" Then
                        MsgBox("Please complete all data", MsgBoxStyle.Information, "Stays")
                        Exit Sub
                    End If
                End If
            Next

            ' Old results are cleared first, so a rejected configuration leaves no stale numbers
            ' on screen.
            ClearRes()
            ' Implicit String-to-Single conversion; non-numeric text throws and ends in the "Error
            ' in Calc" message.
            Tipld = txtTip.Text
            TipDir = txtDir.Text

            TipHt = txtPoleHt.Text
            Dir1 = txtDir1.Text
            Dir2 = txtDir2.Text
            Att1 = txtA1.Text
            Att2 = txtA2.Text
            Ang1 = txtG1.Text
            Ang2 = txtG2.Text

            ' Dir180 is the direction opposite the tip load, folded back into range. For example,
            ' 270 gives 450, then 90; 180 gives exactly 360, which is kept because the test is
            ' strictly greater than.
            Dir180 = TipDir + 180
            If Dir180 > 360 Then Dir180 = Dir180 - 360

            ' A stay must lie at least 90° away from the tip load direction. With TipDir 0, Dir1
            ' 80 is rejected while Dir1 170 passes.
            If GetDiff(TipDir, Dir1) < 90 Then
                MsgBox("Stay 1 is less than 90° from tipload direction", MsgBoxStyle.Information, "Stays")
                Exit Sub
            ElseIf GetDiff(TipDir, Dir2) < 90 Then
                MsgBox("Stay 2 is less than 90° from tipload direction", MsgBoxStyle.Information, "Stays")
                Exit Sub
            ElseIf Dir1 = Dir2 And Dir1 = Dir180 Then
                Dir1 = Dir1 - 2
                Dir2 = Dir2 + 2
            Else
                If PnWCommon2.PnWCommon2.ValidAngles(Dir180, Dir1, Dir2) = False Then
                    MsgBox("Stay configuration is not valid", MsgBoxStyle.Information, "Stays")
                    Exit Sub
                End If
            End If
            Calc_Twostays()
        Catch ex As Exception
            MsgBox("Error in Calc" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try

    End Sub
    ''' <summary>
    ''' Turns a stay's plan direction, attachment height and angle to ground into two angles,
    ''' measured against the line opposite the tip load. If anything throws, a message is shown and
    ''' the result keeps its default Alpha and Beta of zero.
    ''' </summary>
    Private Function GetAB(StayDir As Single, AttHt As Single, AngleG As Single) As AlphaBeta
        Try
            Dim DirDiff As Single = GetDiff(StayDir, Dir180)
            With GetAB
                ' Xp is the horizontal run from pole to anchor: height over tan(angle). Height 8 m
                ' at 45° gives Xp = 8.
                Dim Xp As Single = AttHt / Tand(AngleG)
                ' Alpha, in radians. With DirDiff 0 and the numbers above, it is atan(8·1/√(64+0))
                ' = atan(1), about 0.785 rad (45°).
                .Alpha = Math.Atan(Xp * Cosd(DirDiff) / Math.Sqrt(AttHt ^ 2 + (Xp * Sind(DirDiff)) ^ 2))
                ' Beta is atan(sin(DirDiff)/tan(AngleG)); it is 0 when the stay is directly
                ' opposite the tip load.
                .Beta = Math.Atan(Sind(DirDiff) / Tand(AngleG))
            End With

        Catch ex As Exception
            MsgBox("Error in GetAB" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")

        End Try

    End Function

    ''' <summary>
    ''' Smallest angle between two compass directions, from 0 to 180. For example, 350 and 10 give
    ''' |340|, which is above 180, so the result is 20.
    ''' </summary>
    Private Function GetDiff(dir1 As Single, dir2 As Single) As Single
        Dim diffDir As Single = Math.Abs(dir1 - dir2)
        If diffDir > 180 Then diffDir = 360 - diffDir
        GetDiff = diffDir
    End Function

    ''' <summary>
    ''' Solves the two-stay equilibrium for the tension in each stay from the GetAB angles. It then
    ''' shows the tensions, their combined vertical load on the pole and, when the conductor code is
    ''' known, each stay's percentage of breaking load.
    ''' </summary>
    Private Sub Calc_Twostays()
        Try

            Dim ab1 As AlphaBeta = GetAB(Dir1, Att1, Ang1)
            Dim ab2 As AlphaBeta = GetAB(Dir2, Att2, Ang2)

            ' TR1 is the tension in stay 1. The tip load times the pole height forms the
            ' overturning moment, which is resolved against both stays' Alpha and Beta and divided
            ' by stay 1's attachment height.
            Dim TR1 As Single = Tipld * TipHt * Cos(ab2.Alpha) * Sin(ab2.Beta) / (Att1 * (Cos(ab1.Alpha) * Sin(ab2.Alpha) * Sin(ab1.Beta) + Cos(ab2.Alpha) * Sin(ab1.Alpha) * Sin(ab2.Beta)))
            ' Stay 2 tension from the same equilibrium, divided by stay 2's attachment height.
            Dim TR2 As Single = Tipld * TipHt * Cos(ab1.Alpha) / Sin(ab2.Alpha) * Sin(ab1.Beta) / (Att2 * (Cos(ab1.Alpha) * Sin(ab1.Beta) + Sin(ab1.Alpha) / Tan(ab2.Alpha) * Sin(ab2.Beta)))
            ' The vertical load on the pole is the sum of each tension times the sine of its angle
            ' to ground; the angles here are in degrees, so Sind is used.
            Dim TRVert As Single = TR1 * Sind(Ang1) + TR2 * Sind(Ang2)

            lblR1.Text = Math.Round(TR1, 2)
            lblR2.Text = Math.Round(TR2, 2)

            lblVert.Text = Math.Round(TRVert, 2)

            Dim aText As String
            If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                aText = "<font style='FONT-size:x-small'>Stay wire loading:<br>"
                ' Loading percentage = tension / CBL × 100, rounded. For example, 30 over 60 gives
                ' 50; values of 100 or more are wrapped in red.
                Dim [aS] As Single = Math.Round(TR1 / aCond.CBL * 100)
                If [aS] < 100 Then
                    aText += "Stay 1: " & [aS].ToString & "%"
                Else
                    aText += "<font style='color:red'>Stay 1: " & [aS].ToString & "%</font>"
                End If
                aText += "<br>"
                [aS] = Math.Round(TR2 / aCond.CBL * 100)
                If [aS] < 100 Then
                    aText += "Stay 2: " & [aS].ToString & "%"
                Else
                    aText += "<font style='color:red'>Stay 2: " & [aS].ToString & "%</font>"
                End If
                aText += "</font>"
            Else
                aText = ""
            End If
            ResultHtmlLabel.Text = aText
        Catch ex As Exception
            MsgBox("Error in calc1 function." & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Two Stays")
        End Try
    End Sub

    ''' <summary>
    ''' One-stay calculation: takes moments about the flexure point rather than the ground, then
    ''' converts the horizontal stay force into wire tension and its vertical component.
    ''' </summary>
    Private Sub Calc_Onestay()
        Try

            ' Same completeness check as the two-stay panel, but skips TextBox1 and txtFlex1; the
            ' lower-case names still match because comparisons ignore case.
            For Each T0 In Panel3.Controls
                If TypeOf T0 Is TextBox Then
                    Select Case T0.name
                        Case "textbox1", "txtflex1"
                            Continue For
                    End Select
                    If T0.text = "" Then
                        MsgBox("Please complete all data", MsgBoxStyle.Information, "Stays")
                        Exit Sub
                    End If
                End If
            Next


            Tipld = txtTipLd0.Text
            TipDir = txtTipDir0.Text

            TipHt = txtPl0.Text
            ' Lever arm of the tip load above the flexure point.
            Dim flexHt As Single = TipHt - txtFlex1.ToSingle
            Dir1 = txtDir0.Text
            Att1 = txtSt0.Text
            Ang1 = txtStDir0.Text

            Dir180 = TipDir + 180
            If Dir180 > 360 Then Dir180 = Dir180 - 360
            ' Only the part of the tip load lying along the stay's plan direction is resisted:
            ' Tipld × cos of the angle between the stay and the opposite of the tip load.
            Dim Ft As Single = Tipld * Cosd(GetDiff(Dir180, Dir1))
            ' Moment balance about the flexure point: Ft × (TipHt − flex) = F1 × (Att1 − flex).
            Dim F1 As Single = Ft * flexHt / (Att1 - txtFlex1.ToSingle)
            ' Horizontal force to wire tension through the angle to ground. For example, Tipld 10,
            ' stay directly opposite, TipHt 10, flex 0, Att1 8 and angle 60° give F1 = 12.5, T1 =
            ' 25 and a vertical load of about 21.65.
            Dim T1 As Single = F1 / Cosd(Ang1)
            Dim myV As Single = T1 * Sind(Ang1)
            lblLoad0.Text = Math.Round(T1, 2)
            lblVer0.Text = Math.Round(myV, 2)

            Dim aText As String
            If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                Dim [aS] As Single = Math.Round(T1 / aCond.CBL * 100)
                If [aS] < 100 Then
                    aText = "<font style='FONT-size:x-small'>Stay wire loading: " & [aS].ToString & "%"
                Else
                    aText = "<font style='FONT-size:x-small;color:red'>Stay wire loading: " & [aS].ToString & "%"

                End If
                aText += "</font>"
            Else
                aText = ""
            End If
            ResultHtmlLabel.Text = aText
        Catch ex As Exception
            MsgBox("Error in Calc 1 stay" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Sub

    ''' <summary>
    ''' Empties every text box in the two-stay panel and its results.
    ''' </summary>
    Private Sub ClearData()

        For Each t1 In Panel1.Controls
            If TypeOf t1 Is TextBox Then
                t1.text = ""
            End If
        Next
        ClearRes()

    End Sub

    ''' <summary>
    ''' ClearRes and ClearRes0 both blank lblStayCap and ResultHtmlLabel, so clearing one layout
    ''' also clears the shared result text.
    ''' </summary>
    Private Sub ClearRes()
        lblVert.Text = ""
        lblR1.Text = ""
        lblR2.Text = ""
        lblStayCap.Text = ""
        ResultHtmlLabel.Text = ""
    End Sub

    Private Sub ClearRes0()
        lblLoad0.Text = ""
        lblVer0.Text = ""
        lblStayCap.Text = ""
        ResultHtmlLabel.Text = ""
    End Sub

    Private Sub Clearall0()

        For Each t1 In Panel3.Controls
            If TypeOf t1 Is TextBox Then
                t1.text = ""
            End If
        Next
        ClearRes0()

    End Sub

    ''' <summary>
    ''' Any input edit blanks the two-stay results, so shown numbers always belong to the current
    ''' inputs.
    ''' </summary>
    Private Sub txtTip_TextChanged(sender As Object, e As EventArgs) Handles _
        txtTip.TextChanged, txtDir.TextChanged, txtA1.TextChanged, txtA2.TextChanged, txtG1.TextChanged, _
        txtG2.TextChanged, txtDir1.TextChanged, txtDir2.TextChanged, txtPoleHt.TextChanged
        ClearRes()
    End Sub

    ''' <summary>
    ''' PrintPage handler target; m_PrintBitmap must be set through GetIMage before a print starts,
    ''' because the handler draws it without checking.
    ''' </summary>
    Private WithEvents m_PrintDocument As PrintDocument

    Private m_PrintBitmap As Bitmap

    ''' <summary>
    ''' Raster-operation code passed to BitBlt for a plain copy from source to destination.
    ''' </summary>
    Private Const SRCCOPY = 13369376
    <System.Runtime.InteropServices.DllImport("gdi32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Private Shared Function BitBlt(hdcDest As IntPtr, nXDest As Integer, nYDest As Integer,
                                   nWidth As Integer, nHeight As Integer,
                                   hdcSrc As IntPtr, nXSrc As Integer, nYSrc As Integer,
                                   dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Captures the form's client area by copying pixels from the form's device context into a
    ''' bitmap of the same size.
    ''' </summary>
    Private Function GetFormImage() As Bitmap
        ' Make the bitmap.
        Dim myGraphics As Graphics = Me.CreateGraphics()
        Dim bm_width As Integer = Me.ClientSize.Width
        Dim bm_height As Integer = Me.ClientSize.Height
        Dim bm As New Bitmap(bm_width, bm_height, myGraphics)
        Dim bm_graphics As Graphics = Graphics.FromImage(bm)
        Dim bm_dc As IntPtr = bm_graphics.GetHdc
        ' Get the form's device context.
        Dim frm_dc As IntPtr = myGraphics.GetHdc
        ' Copy the form's image onto the Bitmap.
        BitBlt(bm_dc, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height, frm_dc, 0, 0, SRCCOPY)
        ' Both device contexts are released before their Graphics objects are disposed; the
        ' returned bitmap belongs to the caller.
        myGraphics.ReleaseHdc(frm_dc)
        bm_graphics.ReleaseHdc(bm_dc)
        bm_graphics.Dispose()
        myGraphics.Dispose()

        Return bm
    End Function

    Private Sub m_PrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles m_PrintDocument.PrintPage
        ' Centres the image inside the margins. For example, a 700-pixel margin width and a
        ' 500-pixel bitmap give X = left margin + 100.
        Dim X As Integer = e.MarginBounds.X + (e.MarginBounds.Width - m_PrintBitmap.Width) \ 2
        Dim Y As Integer = e.MarginBounds.Y + (e.MarginBounds.Height - m_PrintBitmap.Height) \ 2
        e.Graphics.DrawImage(m_PrintBitmap, X, Y)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Stores the form image for printing and also puts it on the clipboard.
    ''' </summary>
    Private Sub GetIMage()
        m_PrintBitmap = GetFormImage()
        Clipboard.SetDataObject(m_PrintBitmap)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If Not modVarious.TrialMode Then
            PDFRep_2stays()
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If
    End Sub

    ''' <summary>
    ''' Builds a two-column PDF report from the two-stay inputs and result labels, writes it to a
    ''' temp path and opens it.
    ''' </summary>
    Private Sub PDFRep_2stays()

        Try
            Dim myD As New PNWDocument(True, "")

            ' GetTempFileName creates an empty .tmp file, which is deleted; its name, with .pdf
            ' swapped in, becomes the target for Render.
            Dim RepFileString As String = IO.Path.GetTempFileName()
            IO.File.Delete(RepFileString)
            RepFileString = RepFileString.Replace(".tmp", ".pdf")

            Dim s0 As New Section("Stay report")
            With s0
                .Add(PNWReports.Structures.ColumnSpan("Stay Report", "subheader"))
                Dim t1 As New Table(2)
                t1.Add({"Pole ID", txtID.Text})
                t1.Add({"Pole height (m)", txtPoleHt.Text})
                t1.Add({"Tipload (kN)", txtTip.Text})
                t1.Add({"Tipload direction ", txtDir.Text})
                t1.Add({""})
                t1.Add({"Stay 1 attachment ht (m)", txtA1.Text})
                t1.Add({"Direction ", txtDir1.Text})
                t1.Add({"Angle to ground ", txtG1.Text})
                t1.Add({""})
                t1.Add({"Stay 2 attachment ht (m)", txtA2.Text})
                t1.Add({"Direction ", txtDir2.Text})
                t1.Add({"Angle to ground ", txtG2.Text})
                t1.Add({""})
                Dim aS0 As String = "Load in stay 1 (kN) "
                Dim [aS] As String = lblR1.Text
                ' The percentage is appended only when the conductor code is found; CSng on an
                ' empty result label throws, which ends in the "Error in Report" message.
                If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                    aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                    [aS] += " (" & Math.Round(CSng(lblR1.Text) / aCond.CBL * 100) & "% loaded)"
                End If
                t1.Add({aS0, [aS]})
                aS0 = "Load in stay 2 (kN) "
                [aS] = lblR2.Text
                If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                    aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                    [aS] += " (" & Math.Round(CSng(lblR2.Text) / aCond.CBL * 100) & "% loaded)"
                End If
                t1.Add({aS0, [aS]})
                t1.Add({""})
                t1.Add({"Vertical load on pole due to stays (kN)", lblVert.Text})
                t1.Add({""})
                ' lblData carries the conductor and pole-strength summary written by Datalabel.
                t1.Add({lblData.Text})
                t1.CellSpacing = 10
                .Add(t1)
            End With

            myD.Add(s0)

            myD.FontSize = 10
            myD.Render(RepFileString)

            ' Opens the PDF with the shell's default handler.
            Process.Start(RepFileString)

        Catch ex As Exception
            MsgBox("Error in Report" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Sub

    ''' <summary>
    ''' One-stay version of the report, including the flexure point and the single stay's load and
    ''' vertical component.
    ''' </summary>
    Private Sub PDFRep_1stay()

        Try
            Dim myD As New PNWDocument(True, "")

            Dim RepFileString As String = IO.Path.GetTempFileName()
            IO.File.Delete(RepFileString)
            RepFileString = RepFileString.Replace(".tmp", ".pdf")

            Dim s0 As New Section("Stay report")

            With s0
                .Add(PNWReports.Structures.ColumnSpan("Stay Report", "subheader"))
                Dim t1 As New Table(2)
                t1.Add({"Pole ID", TextBox1.Text})
                t1.Add({"Pole height (m)", txtPl0.Text})
                t1.Add({"Flexure point (m)", txtFlex1.Text})
                t1.Add({"Tipload (kN)", txtTipLd0.Text})
                t1.Add({"Tipload direction ", txtTipDir0.Text})
                t1.Add({""})
                t1.Add({"Stay attachment ht (m)", txtSt0.Text})
                t1.Add({"Direction ", txtDir0.Text})
                t1.Add({"Angle to ground ", txtStDir0.Text})
                t1.Add({""})
                Dim aS0 As String = "Load in stay (kN) "
                Dim [aS] As String = lblLoad0.Text

                If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                    aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                    [aS] += " (" & Math.Round(CSng(lblLoad0.Text) / aCond.CBL * 100) & "% loaded)"
                End If
                t1.Add({aS0, [aS]})

                t1.Add({""})
                t1.Add({"Vertical load on pole due to stay (kN)", lblVer0.Text})
                t1.Add({""})
                t1.Add({lblData.Text})
                t1.CellSpacing = 10
                .Add(t1)
            End With

            myD.Add(s0)

            myD.FontSize = 10
            myD.Render(RepFileString)

            Process.Start(RepFileString)

        Catch ex As Exception
            MsgBox("Error in Report" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Sub

    ''' <summary>
    ''' Sidewalk-stay version of the report.
    ''' </summary>
    Private Sub PDFRep_sidewalk()
        Try
            Dim myD As New PNWDocument(True, "")

            Dim RepFileString As String = IO.Path.GetTempFileName()
            IO.File.Delete(RepFileString)
            RepFileString = RepFileString.Replace(".tmp", ".pdf")

            Dim s0 As New Section("Stay report")

            With s0
                .Add(PNWReports.Structures.ColumnSpan("Stay Report", "subheader"))
                Dim t1 As New Table(2)

                t1.Add({"Pole ID", txtIDss.Text})
                t1.Add({"Pole height hₜ (m)", txtHtSS.Text})
                t1.Add({"Tipload (kN)", SidewalkTiploadTextBox.Text})
                t1.Add({""})
                t1.Add({"D (m)", txtD.Text})
                ' When no angle was typed, the rows for hc and x, from which the angle is worked
                ' out, are listed instead.
                If txtAngleSS.Text = "" Then
                    t1.Add({"Ø (calculated)", txtAngleSS.Text})
                    t1.Add({"hc ", txtHc.Text})
                    t1.Add({"x", txtX.Text})
                Else
                    t1.Add({"Ø ", txtAngleSS.Text})
                End If
                t1.Add({""})

                Dim aS0 As String = "Load in stay (kN) "
                Dim [aS] As String = SidewalkResultLabel.Text

                If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                    aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                    [aS] += " (" & Math.Round(CSng(SidewalkResultLabel.Text) / aCond.CBL * 100) & "% loaded)"
                End If
                t1.Add({aS0, [aS]})

                t1.Add({""})
                t1.Add({""})
                t1.Add({lblData.Text})
                t1.CellSpacing = 10
                .Add(t1)
            End With

            myD.Add(s0)

            myD.FontSize = 10
            myD.Render(RepFileString)

            Process.Start(RepFileString)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grade list from the ini file, builds the conductor autocomplete list and removes
    ''' the second tab page. A failure at any step skips the steps after it.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim strln As String
            Dim myvar As Object
            Dim myv As Short = 1

            Label13.Text = "Module version " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & vbCrLf & vbCrLf &
                "This module assumes the pole acts as a strut, free to rotate at ground level."

            With New IniFile(inif)
                ' Keys "1", "2", "3" and so on in section strengthgroups are read until one comes
                ' back empty.
                While .GetString("strengthgroups", CStr(myv), "") <> ""
                    strln = .GetString("strengthgroups", CStr(myv), "")
                    ' Each entry is split on ";": the first part is the grade name and the second
                    ' part its strength.
                    myvar = strln.Split(CChar(";"))
                    comboGrade.Items.Add(myvar(0))
                    ' A repeated grade name makes Collection.Add throw, which aborts the rest of
                    ' the load.
                    Strengths.Add(myvar(1), CStr(myvar(0)))
                    myv = myv + CShort(1)
                End While
            End With
            If comboGrade.Items.Count > 0 Then comboGrade.SelectedIndex = 0

            LoadCondList()

            Dim myModel As New clspnwmodel
            TabControl1.TabPages.RemoveAt(1)
        Catch ex As Exception
            MsgBox("Error in frmLoad" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ClearData()
    End Sub

    Private Sub btnClear0_Click(sender As Object, e As EventArgs) Handles btnClear0.Click
        Clearall0()
    End Sub

    Private Sub btnCalc0_Click(sender As Object, e As EventArgs) Handles btnCalc0.Click
        Calc_Onestay()
    End Sub

    Private Sub btnRep0_Click(sender As Object, e As EventArgs) Handles btnRep0.Click
        If Not modVarious.TrialMode Then
            PDFRep_1stay()
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If
    End Sub

    Private Sub txtTipLd0_TextChanged(sender As Object, e As EventArgs) Handles _
        txtTipDir0.TextChanged, txtPl0.TextChanged, txtSt0.TextChanged,
        txtStDir0.TextChanged, txtTipLd0.TextChanged, txtDir0.TextChanged, txtFlex1.TextChanged
        ClearRes0()
    End Sub

    ''' <summary>
    ''' Writes the selected conductor's breaking load and diameter, with units chosen by the Metric
    ''' setting, plus the selected grade's pole strength, into lblData.
    ''' </summary>
    Private Sub Datalabel()
        Try
            Dim aText As String
            If clspnwmodel.CondDB_orig.Contains(txtCode.Text) Then
                aCond = New CondParameters
                aCond = clspnwmodel.CondDB_orig(txtCode.Text)
                Dim [aS] As Single = aCond.CBL
                aText = "Stay wire strength: " & [aS].ToString
                If clspnwmodel.Metric Then
                    aText += "kN"
                Else
                    aText += "lb"
                End If
                [aS] = aCond.Diam
                aText += vbCrLf & "Stay wire diameter: " & [aS].ToString
                If clspnwmodel.Metric Then
                    aText += "mm"
                Else
                    aText += "in"
                End If
            Else
                aText = ""
            End If

            ' The grade text must be a key in Strengths, otherwise the lookup throws and the error
            ' message is shown.
            If Not comboGrade.Text = "" Then aText = aText & vbCrLf & "Pole strength: " & Strengths(comboGrade.Text) & " MPa"
            lblData.Text = aText
        Catch ex As Exception
            MsgBox("Error in DataLabel" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try

    End Sub

    Private Sub comboGrade_TextChanged(sender As Object, e As EventArgs) Handles comboGrade.TextChanged
        Try
        Catch ex As Exception
            MsgBox("Error in Details2" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the one-stay inputs into the two-stay fields as stay 1; the copies fire TextChanged,
    ''' which clears the two-stay results.
    ''' </summary>
    Private Sub btmCopy_Click(sender As Object, e As EventArgs) Handles btmCopy.Click
        Try
            txtTip.Text = txtTipLd0.Text
            txtDir.Text = txtTipDir0.Text

            txtPoleHt.Text = txtPl0.Text

            txtA1.Text = txtSt0.Text
            txtG1.Text = txtStDir0.Text
            txtDir1.Text = txtDir0.Text

        Catch ex As Exception
            MsgBox("Error in Copy" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the conductor code list, limited to stay-wire conductors when chkStayonly is
    ''' ticked, and binds it as txtCode's autocomplete source.
    ''' </summary>
    Private Sub LoadCondList()
        Try
            CondSource.Clear()
            CondNames.Clear()
            Dim aCond As Object
            For Each aCond In clspnwmodel.CondDB_orig
                ' Option Strict Off lets aCond be an Object, so staywire, Code and name1 are read
                ' late-bound.
                If (chkStayonly.Checked And aCond.staywire) Or Not chkStayonly.Checked Then
                    CondSource.Add(aCond.Code)
                    ' A repeated code makes Add throw; the empty Catch then stops the rebuild with
                    ' the lists only partly filled.
                    CondNames.Add(aCond.name1, aCond.Code)
                End If
            Next

            With txtCode
                .AutoCompleteCustomSource = CondSource
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                .AutoCompleteSource = AutoCompleteSource.CustomSource
            End With
        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkStayonly_CheckStateChanged(sender As Object, e As EventArgs) Handles chkStayonly.CheckStateChanged
        Cursor = Cursors.WaitCursor
        LoadCondList()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sidewalk stay tension. The stay angle is either typed in degrees or derived from the
    ''' geometry, and the tip-load moment is then resisted over distance D.
    ''' </summary>
    Private Sub btnSidewalk_Click(sender As Object, e As EventArgs) Handles btnSidewalk.Click
        Try
            Dim aAngle As Single
            If txtAngleSS.Text <> "" Then
                ' A typed angle is converted from degrees to radians.
                aAngle = txtAngleSS.ToSingle / 180 * Math.PI
            Else
                Dim CableMid As Single = txtD.ToSingle - txtX.ToSingle
                ' The angle from vertical is atan of the horizontal offset over hc. The offset is
                ' D − x less half the diameter, taken in mm and converted to m. For example, D 2,
                ' x 0.5, diam 10 and hc 3 give atan(1.495/3).
                aAngle = Math.Atan((CableMid - (txtDiam.ToSingle / 1000 / 2)) / txtHc.ToSingle)
            End If
            ' T = tip load × pole height / (D × cos(angle)); for example, tip load 5, height 10, D
            ' 2 and angle 0 give 25.
            Dim T1 As Single = CSng(SidewalkTiploadTextBox.Text) * txtHtSS.ToSingle / (txtD.ToSingle * Math.Cos(aAngle))

            SidewalkResultLabel.Text = Math.Round(T1, 2)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Any sidewalk input edit blanks the sidewalk result.
    ''' </summary>
    Private Sub SWstayClear() Handles SidewalkTiploadTextBox.TextChanged, txtD.TextChanged, txtAngleSS.TextChanged,
        txtDiam.TextChanged, txtX.TextChanged, txtHc.TextChanged, txtIDss.TextChanged, txtIDss.TextChanged, txtHtSS.TextChanged
        SidewalkResultLabel.Text = ""
    End Sub

    Private Sub btnClearSidewalk_Click(sender As Object, e As EventArgs) Handles btnClearSidewalk.Click
        ClearSidewalkStayTexts()
    End Sub

    ''' <summary>
    ''' Empties the listed sidewalk inputs and the result label.
    ''' </summary>
    Private Sub ClearSidewalkStayTexts()
        Try
            ' clear textboxes
            Dim tb() As TextBox = New TextBox() {txtHtSS, txtX, txtD, txtDiam, SidewalkTiploadTextBox, txtAngleSS, txtHc, txtIDss}
            For Each ti As TextBox In tb
                ti.Text = ""
            Next
            SidewalkResultLabel.Text = ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btmReportSidewalk_Click(sender As Object, e As EventArgs) Handles btmReportSidewalk.Click
        PDFRep_sidewalk()
    End Sub
End Class
