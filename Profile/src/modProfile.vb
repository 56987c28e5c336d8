' Backs the profile window. Table properties forward the shared profile tables to ProfilerTables3
' and ProfileFunctions; edit routines move, delete and rename poles and clear segments in those
' tables; and the rest builds the PDF profile report. SetPrintSpanDetails fills DetailstoPrint,
' which Printout, AddContent and CCTTableinReport then read to choose the report's parts and
' columns. Printout renders a portrait section (AddContent) and a landscape circuits section
' (AddCCTDetailsToPDF), can append per-pole tip load PDFs (GenerateTiploadReports) and an options
' report, and opens the result. Option Compare Text makes the module's = and <> string tests and
' Select Case ignore case.
Option Compare Text

Imports System.IO
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering
Imports System.Drawing.Imaging
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports System.Xml
Imports ProfilerWPFwindows
Imports PnWModel

Public Module modProfile
    ''' <summary>
    ''' None of the table properties holds data of its own. Each getter and setter goes to the
    ''' shared module field, so a table replaced here is the same object the other modules read.
    ''' </summary>
    Public Property Dt_seg_temps As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_seg_temps
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_seg_temps = value
        End Set
    End Property
    ''' <summary>
    ''' The getter reads ProfilerTables3, but the setter assigns ProfileFunctions.modCommonStuff's
    ''' property instead. dt_seg_attpt and dt_ground below follow the same pattern.
    ''' </summary>
    Public Property dt_profpoles As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_profpoles
        End Get
        Set(ByVal value As DataTable)
            ProfileFunctions.modCommonStuff.dt_profpoles = value
        End Set
    End Property
    Public Property dt_segments As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_segments
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_segments = value
        End Set
    End Property
    Public Property dt_constr As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_constr
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_constr = value
        End Set
    End Property
    Friend hLcProp As Integer
    Public Property Dt_conds As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_conds
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_conds = value
        End Set
    End Property
    Public Property Dt_CCTs As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_CCTs
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_CCTs = value
        End Set
    End Property
    Public sdv As String
    Public Property Dt_remarks As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_remarks
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_remarks = value
        End Set
    End Property
    Public Property Dt_cctLabels As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_cctLabels
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_cctLabels = value
        End Set
    End Property

    Friend ImportFlag As Boolean
    Public Property Dt_profobject As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_profobject
        End Get
        Set(ByVal value As DataTable)
            ProfilerTables3.modProfilerTables3.dt_profobject = value
        End Set
    End Property
    Public Property dt_seg_attpt As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_seg_attpt
        End Get
        Set(ByVal value As DataTable)
            ProfileFunctions.modCommonStuff.dt_seg_attpt = value
        End Set
    End Property
    Public Property dt_ground As DataTable
        Get
            Return ProfilerTables3.modProfilerTables3.dt_ground
        End Get
        Set(ByVal value As DataTable)
            ProfileFunctions.modCommonStuff.dt_ground = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the report shows no tip load text and "N/A" for blowout, and only six circuit
    ''' columns can be dropped. CreateAtiploadStream0 also reloads the pole's tip table before
    ''' writing.
    ''' </summary>
    Friend UsingStressStrainModule As Boolean = False
    Friend PDFreportFinished As Boolean
    Public FormActive As Boolean
    Friend ProfilerClass As ProfileFunctions.clsProfileFunctions
    Public Polea As Structures.PoleData
    Private ccts() As String
    Private dictRes As New Dictionary(Of String, Object)
    Public frmGrid0Return As String

    Public Const NotOp As String = "This feature is not enabled in this version"
    Public dRemarks As New Dictionary(Of Integer, String)
    Friend UndoCollection As New Collection
    ''' <summary>
    ''' Printout sets this before it calls AddContent, which uses the form's client size, menu strip
    ''' and info label to capture the profile picture.
    ''' </summary>
    Private m_afrm0 As frmProfile
    Friend bDisplayUpliftIndicator As Boolean
    Friend UpliftThresh As Single
    ''' <summary>
    ''' Holds the labels of the report parts the user ticked (e.g. "Pole details", "Sag", "don't
    ''' show"). SetPrintSpanDetails replaces it as a whole. List.Contains compares exactly, so the
    ''' case must match, unlike the module's = comparisons.
    ''' </summary>
    Friend DetailstoPrint As New List(Of String)
    Friend ss3 As String
    Friend collGLHt As New Collection
    Friend GndCollDone As Boolean
    ''' <summary>
    ''' Holds tip load texts keyed by pole ID. AddContent uses a cached text when one exists,
    ''' instead of computing the pole's tip load again.
    ''' </summary>
    Friend collTips As New Collection
    Friend USConds As New Collection
    Friend SegXML As New Collection
    Friend DwgObj As clsDrawingObject
    ''' <summary>
    ''' ProfileFunctions's, which its table properties (set by those above too) make again on the current tables
    ''' each time one of the three is replaced (new, open, clear, import, undo).
    ''' </summary>
    Friend ReadOnly Property ProfileCommon As clsProfileCommon.ProfileCommon
        Get
            Return ProfileFunctions.modCommonStuff.ProfileCommon
        End Get
    End Property
    ''' <summary>
    ''' PutCCTsinTipload0 copies this table to build the cct elements of a tip load project.
    ''' </summary>
    Friend Property tTipTable As DataTable
        Get
            Return ProfileFunctions.modCommonStuff.tTipTable
        End Get
        Set(ByVal value As DataTable)
            ProfileFunctions.modCommonStuff.tTipTable = value
        End Set
    End Property
    Friend FileFirstSaved As String
    Friend Property ExternalTiploads As Collection
        Get
            Return ProfileFunctions.modCommonStuff.ExternalTiploads
        End Get
        Set(ByVal value As Collection)
            ProfileFunctions.modCommonStuff.ExternalTiploads = value
        End Set
    End Property


    Friend Property SavedFileName As String
        Get
            Return ProfileFunctions.modCommonStuff.SavedFileName
        End Get
        Set(ByVal value As String)
            ProfileFunctions.modCommonStuff.SavedFileName = value
        End Set
    End Property

    Friend ApiModel As clspnwmodel

    Friend GUI_ As New GUI.clsGUI

    Friend Property dtConstrRules As DataTable
        Get
            Return ProfileFunctions.modProfile.dtConstrRules
        End Get
        Set(ByVal value As DataTable)
            ProfileFunctions.modProfile.dtConstrRules = value
        End Set
    End Property
    Friend GroundLine As New GroundObject
    Friend Property collImages As Collection
        Get
            Return ProfilerTables3.modProfilerTables3.collImages
        End Get
        Set(ByVal value As Collection)
            ProfilerTables3.modProfilerTables3.collImages = value
        End Set
    End Property
    ''' <summary>
    ''' Removes the pole's row first and then its attachments from the segments. When no row
    ''' matches, drs is empty and drs(0) throws; the message is shown and the segments are left as
    ''' they were.
    ''' </summary>
    Friend Sub DeletePole(ByVal sID As String)
        Try
            Dim drs() As DataRow
            drs = dt_profpoles.Select("id='" & sID & "'")
            drs(0).Delete()
            ProfileFunctions.modCommonStuff.DeleteaPoleFromSegs(sID)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' The new chainage is rounded to 2 decimals, and easting and northing come from the ground
    ''' line at the unrounded value. All three change within one BeginEdit/EndEdit. For example,
    ''' newCh 123.456 stores distance 123.46, and the pole's attachment rows then get that rounded
    ''' 123.46.
    ''' </summary>
    Public Sub MoveaPole(ByVal ID As String, ByVal newCh As Single)
        Try
            Dim drs() As DataRow
            drs = dt_profpoles.Select("id='" & ID & "'")
            Dim dr As DataRow = drs(0)
            Dim N, E As Double
            dr.BeginEdit()
            dr.Item("distance") = Math.Round(CDbl(newCh), 2)
            With GroundLine.GetENfromChainage(newCh)
                E = .X
                N = .Y
            End With
            dr.Item("easting") = Math.Round(E, 2)
            dr.Item("northing") = Math.Round(N, 2)
            dr.EndEdit()

            UpdateSegmentPoleChainage(ID, dr("distance"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Every attachment row of the pole, in whatever segment, takes the new chainage. An ID with no
    ''' attachments changes nothing.
    ''' </summary>
    Public Sub UpdateSegmentPoleChainage(ID As String, Ch As Single)
        Try
            Dim drs() As DataRow = dt_seg_attpt.Select("id='" & ID & "'")
            If drs.Count > 0 Then
                For Each dr As DataRow In drs
                    dr.BeginEdit()
                    dr.Item("chain") = Ch
                    dr.EndEdit()
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the ID of the first pole, in table order, whose chainage is within 4 of X; otherwise
    ''' it returns Nothing. For example, X 102 finds a pole at 100 but not one at 95. When two poles
    ''' are within 4, table order decides, not nearness.
    ''' </summary>
    Public Function GetIDfromChainage(ByVal X As Single) As Object
        For Each dr As DataRow In dt_profpoles.Rows
            If Math.Abs(dr.Item("distance") - X) <= 4 Then
                Return dr.Item("id")
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads col as a packed ARGB integer and returns "R,G,B" with alpha dropped. For example,
    ''' &amp;HFF00FF00 gives "0,255,0".
    ''' </summary>
    Public Function GetRGB(col As Integer) As String
        Dim ss As String
        Dim F As System.Drawing.Color = System.Drawing.Color.FromArgb(col)
        ss = F.R.ToString & "," & F.G.ToString & "," & F.B.ToString
        Return ss
    End Function

    ''' <summary>
    ''' The segment's mestype sets the result. A value of -2 computes the ruling span over its
    ''' included attachments in chainage order. A value of -1 returns the SpLen the caller passes.
    ''' Any other value is returned as the span length itself. An unknown segment leaves drs empty;
    ''' it is reported and gives 0.
    ''' </summary>
    Friend Function GetSegmentMES(ByVal seg As String, Optional SpLen As Single = 0.0) As Single
        Try
            Dim drs() As DataRow
            drs = dt_segments.Select("strainsect='" & seg & "'")
            Select Case drs(0).Item("mestype")
                Case -2
                    Dim n As Int16
                    Dim X(1000) As Single
                    Dim dv As New DataView
                    Dim DTatts As DataTable
                    dv.Table = dt_seg_attpt
                    ' Attachments count only when their include column is true, and they are
                    ' sorted by chainage so that neighbouring rows form the spans.
                    dv.RowFilter = "strsection='" & seg & "' AND include"
                    dv.Sort = "chain"
                    DTatts = dv.ToTable
                    Dim i As Int16
                    Dim drRead As DataRow
                    n = DTatts.Rows.Count
                    Dim sum13, sum2 As Single
                    ' Span i runs from attachment i-1 to attachment i, so n attachments give n-1
                    ' spans in X(1) to X(n-1).
                    For i = 1 To n - 1
                        drRead = DTatts.Rows(i)
                        X(i) = ProfileCommon.GetSpanLen(DTatts.Rows(i - 1).Item("id"), drRead.Item("id"), False)
                        sum13 += X(i) ^ 3
                        sum2 += X(i)
                    Next
                    ' Ruling span, sqrt(sum of span³ / sum of spans). Spans of 100 and 200 give
                    ' sqrt((1,000,000 + 8,000,000) / 300) = sqrt(30,000) = 173.21. With fewer than
                    ' two included attachments both sums are 0 and the result is 0.
                    Return If(sum2 > 0, Math.Round(Math.Sqrt(sum13 / sum2), 2), 0)

                Case -1
                    Return SpLen 'the span length

                Case Else
                    Return CSng(drs(0).Item("mestype"))
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Adds up the spans between consecutive included attachments in chainage order and rounds the
    ''' total to 2 decimals. For example, spans of 100.004 and 50.003 give 150.01. With fewer than
    ''' two attachments the loop does not run and the result is 0.
    ''' </summary>
    Friend Function GetSegmentLength(ByVal seg As String) As Single
        Try
            Dim len As Single = 0.0
            Dim spl As Single
            Dim drs() As DataRow
            drs = dt_seg_attpt.Select("strsection='" & seg & "' AND include", "chain")
            Dim i As Int16
            For i = 0 To drs.Count - 2
                spl = ProfileCommon.GetSpanLen(drs(i).Item("id"), drs(i + 1).Item("id"), False)
                len += spl
            Next i

            Return Math.Round(len, 2)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return 0.0
        End Try

    End Function

    ''' <summary>
    ''' For an unknown ID, Nothing converts to 0 as a Single, so a missing pole and a pole at
    ''' chainage 0 return the same value.
    ''' </summary>
    Public Function GetPoleCh(ByVal ID As String) As Single
        Dim drs() As DataRow
        drs = dt_profpoles.Select("id='" & ID & "'")
        If drs.Length > 0 Then
            Return drs(0).Item("distance")
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    ''' asinh(X) = ln(X + sqrt(X² + 1)). X 0 gives 0 and X 1 gives about 0.8814.
    ''' </summary>
    Public Function InvSinh(X As Single) As Single
        InvSinh = Math.Log(X + Math.Sqrt(X * X + 1))
    End Function

    ''' <summary>
    ''' Sin and Cos take degrees and convert by π/180. Sin(30) is 0.5 and Cos(60) is 0.5.
    ''' </summary>
    Public Function Sin(deg As Single) As Single
        Sin = Math.Sin(deg * Math.PI / 180)
    End Function
    Public Function Cos(deg As Single) As Single
        Cos = Math.Cos(deg * Math.PI / 180)
    End Function

    ''' <summary>
    ''' Builds the profile report and opens it in the default PDF viewer. The MigraDoc part is first
    ''' rendered to a temp file. Only when full tip load reports or the options printout are asked
    ''' for is it re-read page by page into a new PdfSharp document, together with those extra PDFs,
    ''' and saved under a second name. Failures in the steps after the pole picker end the report
    ''' with a message.
    ''' </summary>
    Public Sub Printout(ByVal afrm As Form)
        Try
            Dim doc As New Document
            Dim docTiploads As New Document
            Dim sec0, sec1 As Section
            sec0 = New Section
            sec1 = New Section
            ' GetTempFileName creates an empty .tmp file. The report is saved under that name with
            ' ".pdf" appended, so the .tmp file stays beside it.
            Dim tmplt As String = System.IO.Path.GetTempFileName & ".pdf"
            Dim bTiploads As Boolean = False
            If DetailstoPrint.Contains("Full tipload reports") Then bTiploads = True
            Dim aLst As New List(Of String)
            ' The picker is created before the If so it stays in scope when GenerateTiploadReports
            ' later reads its Excel and individual-files check boxes.
            Dim fs As New frmPolesSelect
            If bTiploads Then
                Dim dvx As New DataView
                Dim drRead As DataRow
                dvx.Table = dt_profpoles
                dvx.Sort = "distance"
                ' Poles are listed in chainage order, all ticked. The IDs still ticked when the
                ' dialog closes are the ones tip load reports are made for.
                For Each drRead In dvx.ToTable.Rows
                    fs.CheckedListBox1.Items.Add(drRead.Item("id"), True)
                Next
                fs.ShowDialog()
                For Each s As String In fs.CheckedListBox1.CheckedItems
                    aLst.Add(s)
                Next
            End If

            m_afrm0 = afrm
            Dim docinfo As MigraDoc.DocumentObjectModel.DocumentInfo = doc.Info
            docinfo.Author = "SylaVia"
            docinfo.Title = "Profile Report"
            PnWCommon2.modMisc.DefineStyles(doc)
            ' A4 with a 2 cm left and a 1 cm right margin leaves 18 cm of text width. This matches
            ' the pole table's columns of 6 + 5 + 7 cm. The segment table uses 16.5 cm of it.
            sec0 = doc.AddSection()
            sec0.PageSetup = doc.DefaultPageSetup.Clone()
            sec0.PageSetup.PageFormat = MigraDoc.DocumentObjectModel.PageFormat.A4
            sec0.PageSetup.LeftMargin = Unit.FromCentimeter(2)
            sec0.PageSetup.RightMargin = Unit.Parse("1cm")

            AddContent(sec0)
            ' The circuits section copies the portrait setup and turns it landscape, which leaves
            ' 29.7 − 3 = 26.7 cm of text width. The full 16 circuit columns at 1.6 cm come to 25.6
            ' cm and fit.
            sec1 = doc.AddSection()
            With sec1
                .PageSetup = sec0.PageSetup.Clone()
                .PageSetup.Orientation = MigraDoc.DocumentObjectModel.Orientation.Landscape
            End With
            AddCCTDetailsToPDF(sec1)


            Dim pdfRenderer As New PdfDocumentRenderer(True)
            pdfRenderer.Document = doc
            pdfRenderer.RenderDocument()
            pdfRenderer.PdfDocument.Save(tmplt)

            Dim outputPDF As New PdfSharp.Pdf.PdfDocument()
            Dim tmplt1 As String
            ' Only in this branch are pages copied into outputPDF. Otherwise the MigraDoc file is
            ' opened as it is.
            If bTiploads Or clspnwmodel.GetPnWOpt("misc", "printoptions") Then
                ' Pages can be added to another PdfSharp document only from a document opened in
                ' Import mode. The same applies to the tip load and options files below.
                Dim inputPDF As PdfSharp.Pdf.PdfDocument = PdfReader.Open(tmplt, PdfDocumentOpenMode.Import)
                Dim i As Int16
                For i = 0 To inputPDF.PageCount - 1
                    Dim page As PdfSharp.Pdf.PdfPage = inputPDF.Pages(i)
                    outputPDF.AddPage(page)
                Next

                If bTiploads Then
                    ' Every .pdf in the returned folder is appended in the order
                    ' Directory.GetFiles returns them, which need not be chainage order.
                    Dim dirname As String = GenerateTiploadReports(fs.chkSaveToExcel.Checked, aLst, fs.chkIndiv.Checked)
                    Dim afiles() As String = Directory.GetFiles(dirname, "*.pdf")
                    For Each aFile In afiles
                        inputPDF = PdfReader.Open(aFile, PdfDocumentOpenMode.Import)
                        For i = 0 To inputPDF.PageCount - 1
                            Dim page As PdfSharp.Pdf.PdfPage = inputPDF.Pages(i)
                            outputPDF.AddPage(page)
                        Next
                    Next
                End If

                If clspnwmodel.GetPnWOpt("misc", "printoptions") Then
                    ' The options pages come from PNWReports' document as a separate PDF. A
                    ' failure to open it is swallowed, so the report still appears without them.
                    Dim doc1 As New PNWReports.Structures.PNWDocument("")
                    Dim tmplt2 As String = System.IO.Path.GetTempFileName & ".pdf"
                    doc1.Add(Structures.modFunctions.OptionsReport({"General", "Sag Tension", "Conductor Windage", "Load combinations", "Profiler", "Span reduction Factor"}))
                    doc1.Render(tmplt2)

                    Try
                        Dim ssPdf As PdfSharp.Pdf.PdfDocument = PdfReader.Open(tmplt2, PdfDocumentOpenMode.Import)
                        For i = 0 To ssPdf.PageCount - 1
                            Dim page As PdfSharp.Pdf.PdfPage = ssPdf.Pages(i)
                            outputPDF.AddPage(page)
                        Next
                    Catch ex As Exception
                    End Try
                End If
                ' The merged report gets its own name, so the file at tmplt is left as MigraDoc
                ' rendered it.
                tmplt1 = tmplt & ".plus.pdf"
                outputPDF.Save(tmplt1)
            Else
                tmplt1 = tmplt
            End If
            System.Diagnostics.Process.Start(tmplt1)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report")
        End Try

    End Sub

    ''' <summary>
    ''' Fills the portrait section in this order: title, a footer (date, project, page number,
    ''' version, serial and a 10 mm logo), the project heading, the unit list, then the profile
    ''' picture and the pole table when they are ticked, and always the segment table. An exception
    ''' stops the rest of the section, but Printout still renders what was added.
    ''' </summary>
    Private Sub AddContent(ByVal asec As Section)
        Dim drsPoles() As DataRow
        Dim sPoleList As String
        Dim drsTemps() As DataRow
        Dim n As Int16
        Dim sHead, sVer As String
        Dim tbl As Table
        Dim sLogo, sNumConds As String
        Dim bmpLogo As Bitmap
        Dim cp As Structures.CondParameters
        Dim s1, s2, s3, s4, s5, s6, sID As String
        Dim i, k As Int16
        Dim drRead As DataRow
        Dim drsAtt() As DataRow
        Dim dv As New DataView
        ' This paragraph is the section's primary footer, built before the section body.
        Dim para As New Paragraph
        Try
            With asec
                sHead = "Profile Report"
                .AddParagraph(sHead, "Title")
                sVer = "v" & CType(clspnwmodel.CommonInfo, Dictionary(Of String, Object))("version").ToString
                para.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString & ".  " & ProfileFunctions.modCommonStuff.ProjTitle)
                para.AddTab()
                para.AddPageField()
                para.AddTab()
                para.AddText("Report by Poles 'n' Wires " & sVer & " #" & PNWCommon.Util.LicenceFileValues("serial"))
                ' MigraDoc adds images by file name, so the logo resource is first saved as a temp
                ' PNG.
                bmpLogo = New Bitmap(My.Resources.logo30mm600dpi)
                sLogo = System.IO.Path.GetTempFileName & ".png"
                bmpLogo.Save(sLogo, ImageFormat.Png)
                bmpLogo.Dispose()
                Dim imgLogo As MigraDoc.DocumentObjectModel.Shapes.Image = para.AddImage(sLogo)
                imgLogo.LockAspectRatio = True
                imgLogo.Height = "10mm"
                .Footers.Primary.Add(para)
                .AddParagraph("Project: " & ProfileFunctions.modCommonStuff.ProjTitle, "heading2")
                sHead = "Units:" & vbCrLf
                If clspnwmodel.Metric Then
                    sHead &= "Lengths: metres" & vbCrLf
                    sHead &= "Tensions: kN" & vbCrLf
                    sHead &= "Temperature: °C" & vbCrLf
                Else
                    sHead &= "Lengths: feet" & vbCrLf
                    sHead &= "Tensions: lbs" & vbCrLf
                    sHead &= "Temperature: °F" & vbCrLf
                End If
                .AddParagraph(sHead)

                Dim drsSegs() As DataRow
                Dim imgHt As Int16
                If DetailstoPrint.Contains("Profile image") Then
                    ' The capture is the client area below the menu strip, less the info label's
                    ' width. h and w are its height and width in pixels.
                    Dim h As Integer = m_afrm0.ClientSize.Height - m_afrm0.MenuStrip1.Height
                    Dim w As Integer = m_afrm0.ClientSize.Width - m_afrm0.lblInfo.Width
                    Dim sScreen As String = PNWCommon.modVarious.CopyScreen(m_afrm0, h, w, 0, m_afrm0.MenuStrip1.Height)
                    Dim sImgFile As String
                    ' A capture wider than it is tall is turned 90° so it runs down the portrait
                    ' page. It is then drawn 18 cm high and 18·h/w cm wide. For example, w 1200
                    ' and h 600 give a 9 cm width and Left = (21 − 9)/2 = 6 cm.
                    If w > h Then
                        Dim bmp As New Bitmap(sScreen)
                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        sImgFile = System.IO.Path.GetTempFileName & ".png"
                        bmp.Save(sImgFile, ImageFormat.Png)
                    Else
                        sImgFile = sScreen
                    End If
                    Dim imgProf As MigraDoc.DocumentObjectModel.Shapes.Image = .AddImage(sImgFile)
                    imgProf.LockAspectRatio = True
                    imgHt = 18
                    imgProf.Height = imgHt.ToString & "cm"
                    imgProf.Left = Unit.FromCentimeter((21 - 18 * h / w) / 2)
                    .AddPageBreak()
                End If

                ' The table has one row per pole in chainage order: ID, chainage and height in the
                ' first cell, each segment's attachment height (highest first) in the second, and
                ' the tip load text in the third.
                If DetailstoPrint.Contains("Pole details") Then
                    .AddParagraph("Poles", "heading2")
                    tbl = .AddTable()
                    tbl.BottomPadding = Unit.FromMillimeter(2)
                    tbl.AddColumn("6cm")
                    tbl.AddColumn("5cm")
                    tbl.AddColumn("7cm")
                    AddHeaderRow(tbl, False, "Pole details", "Segments: Att Ht", "Tipload")
                    dv.Table = dt_profpoles
                    dv.Sort = "distance"
                    Dim dtPoles As DataTable = dv.ToTable
                    For i = 0 To dt_profpoles.Rows.Count - 1
                        s1 = ""
                        s2 = ""
                        s3 = ""
                        drRead = dtPoles.Rows(i)
                        sID = drRead.Item("id")
                        s1 = "ID: " & sID & vbCrLf
                        s1 = s1 & "Chainage: " & drRead.Item("distance") & vbCrLf
                        s1 = s1 & "Height: " & drRead.Item("HeightAG")
                        drsAtt = dt_seg_attpt.Select("id='" & sID & "'", "attht DESC")
                        For k = 0 To drsAtt.Count - 1
                            s2 = s2 & drsAtt(k).Item("strsection") & ": " & drsAtt(k).Item("attht") & vbCrLf
                        Next
                        ' The tip load text comes from the external calculation when the pole is
                        ' flagged for it. Otherwise it comes from collTips or a new calculation,
                        ' with its first two characters dropped. Under the stress-strain module
                        ' the cell is left empty.
                        If Not UsingStressStrainModule Then
                            If drRead.Item("externaltiploadcalc") Then
                                s3 = ProfileFunctions.modTiploadStuff.GetTiploadResult_ExistingExternal_WPF(sID, "").Item1
                                s3 = "(Tipload calculated externally)" & vbCrLf & s3
                            Else
                                If collTips.Count > 0 AndAlso collTips.Contains(sID) Then
                                    s3 = collTips(sID)
                                Else
                                    s3 = ProfileFunctions.modTiploadStuff.GetTiploadResult_New_WPF(drRead, "").Item1
                                End If
                                s3 = s3.Substring(2)
                            End If
                        Else
                            s3 = ""
                        End If
                        ' The tip load text's markup becomes plain text. String.Replace is
                        ' case-sensitive whatever Option Compare says, so only these exact tag
                        ' spellings are removed.
                        s3 = s3.Replace("<br>", vbCrLf)
                        ' Replace makes one non-overlapping pass, so three line breaks in a row
                        ' become two, not one.
                        s3 = s3.Replace(vbCrLf & vbCrLf, vbCrLf)
                        Dim sTags() As String = {"<i>", "</i>", "<B>", "</b>", "Resultant loads:", "<font style='font-size:x-small'>", "</font>"}
                        For Each sTag As String In sTags
                            s3 = s3.Replace(sTag, "")
                        Next
                        AddaRow(tbl, False, True, s1, s2, s3)
                    Next
                    ' The borders cover 3 columns and every pole row plus the header row.
                    tbl.SetEdge(0, 0, 3, dt_profpoles.Rows.Count + 1, Edge.Box Or Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, Unit.FromMillimeter(0.1))
                    .AddPageBreak()
                End If

                .AddParagraph("Segments", "heading2")
                tbl = .AddTable()
                tbl.BottomPadding = Unit.FromMillimeter(2)
                tbl.AddColumn("2cm")
                tbl.AddColumn("2cm")
                tbl.AddColumn("1.5cm")
                tbl.AddColumn("2cm")
                tbl.AddColumn("3cm")
                tbl.AddColumn("6cm")
                AddHeaderRow(tbl, False, "ID", "Conductor", "RS", "Tension", "Temps", "Poles")
                ' Segments are listed in strainsect order.
                drsSegs = dt_segments.Select(Nothing, "strainsect")
                For k = 0 To dt_segments.Rows.Count - 1
                    drRead = drsSegs(k)
                    s1 = ""
                    s2 = ""
                    s3 = ""
                    s4 = " "
                    s5 = " "
                    s6 = ""
                    s1 = drRead.Item("strainsect")
                    s2 = drRead.Item("conductor")
                    cp = Structures.CondDB(s2)
                    ' For a segment that uses a construction, the wire count comes from the
                    ' construction named on its first attachment, taken up to "(". For example,
                    ' "Flat 3 (A)" looks up "Flat 3".
                    If Not IsDBNull(drRead.Item("useconstr")) AndAlso drRead.Item("useconstr") Then
                        drsTemps = dt_seg_attpt.Select("strsection='" & s1 & "'")
                        sNumConds = drsTemps(0).Item("constr")
                        Dim sParts() As String = sNumConds.Split("("c)
                        Dim sConstrName As String = sParts(0).Trim
                        n = NumWiresConstr(sConstrName)
                        sNumConds = n.ToString
                    Else
                        sNumConds = drRead.Item("numconds")
                    End If
                    s2 = sNumConds & " x " & s2
                    If cp.Name1.Length > 0 Then s2 = s2 & vbCrLf & "[" & cp.Name1 & "]"
                    ' mes -2 or any positive mes is printed as the number. 0, -1 and other
                    ' negative values print "Independent spans".
                    If drRead.Item("mes") = -2 Or drRead.Item("mes") > 0 Then
                        s3 = drRead.Item("mes").ToString
                    Else
                        s3 = "Independent spans"
                    End If
                    s4 = drRead.Item("tension") & " (" & drRead.Item("tensionunits") & ")"
                    drsTemps = Dt_seg_temps.Select("strsection='" & s1 & "' AND include", "temp")
                    If drsTemps.Count > 0 Then
                        For n = 0 To drsTemps.Count - 1
                            ' s5 starts with a space, so the first label is indented. The
                            ' Substring below drops the last line break.
                            s5 = s5 & drsTemps(n).Item("label") & " (" & drsTemps(n).Item("temp") & "°)" & vbCrLf
                        Next
                        s5 = s5.Substring(0, s5.Length - 2)
                    Else
                        s5 = ""
                    End If
                    drsPoles = dt_seg_attpt.Select("strsection='" & s1 & "' AND include", "chain")
                    sPoleList = ""
                    For Each drPole As DataRow In drsPoles
                        sPoleList = sPoleList & drPole.Item("id") & ", "
                    Next
                    ' The Substring removes the trailing ", " after the last pole ID.
                    s6 = sPoleList.Substring(0, sPoleList.Length - 2)
                    AddaRow(tbl, False, False, s1, s2, s3, s4, s5, s6)
                Next
                tbl.SetEdge(0, 0, 6, dt_segments.Rows.Count + 1, Edge.Box Or Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, Unit.FromMillimeter(0.1))
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; content")
        End Try
    End Sub

    ''' <summary>
    ''' Places the circuit table from CCTTableinReport in the landscape section. There is one 1.6 cm
    ''' column per kept heading, with small centred header cells and small body cells. Each row's
    ''' values are read by column position.
    ''' </summary>
    Private Sub AddCCTDetailsToPDF(asec As Section)
        Dim dt As New DataTable
        Dim ss As String = ""
        Try
            Dim list As String()
            Dim CCTRepData As ProfileFunctions.modCommonStuff.CCTReportData
            Dim ashd, ashd1 As String
            Dim table As Table
            Dim dv2 As New DataView


            With asec
                .AddParagraph("Circuits", "heading2")
                table = .AddTable()
                table.BottomPadding = Unit.FromMillimeter(1)
                table.TopPadding = Unit.FromMillimeter(1)

                CCTRepData = CCTTableinReport()
                dt = CCTRepData.dt.Copy
                ' Cnt and Heads both come from the same trimmed heading array, so list holds
                ' exactly the kept headings.
                ReDim list(CCTRepData.Cnt - 1)
                CCTRepData.Heads.CopyTo(list, 0)

                Dim iCol, iCnt As Int16
                iCnt = list.Length

                Dim i As Int32
                For i = 1 To iCnt
                    table.AddColumn("1.6cm")
                Next

                AddHeaderRow(table, True, list)

                Dim s As String()
                Dim drRead As DataRow

                For Each drRead In dt.Rows
                    s = New String(iCnt - 1) {}
                    For iCol = 0 To iCnt - 1
                        s(iCol) = drRead.Item(iCol)
                    Next
                    AddaRow(table, True, True, s)
                Next

                ' The borders cover all iCnt columns and every data row plus the header.
                table.SetEdge(0, 0, iCnt, dt.Rows.Count + 1, Edge.Box Or Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, Unit.FromMillimeter(0.1))
            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the circuit table. The full heading list loses each optional heading not ticked in
    ''' DetailstoPrint. Then each circuit segment not marked uplift-check-only gives one row, with
    ''' values added in the same order as the headings. On an exception the message is shown and the
    ''' function returns the type's default value.
    ''' </summary>
    Public Function CCTTableinReport() As ProfileFunctions.modCommonStuff.CCTReportData
        Try
            Dim CCTRepData As New ProfileFunctions.modCommonStuff.CCTReportData, x() As String, s() As String
            Dim i As Int16
            Dim dt As New DataTable

            x = {"Circuit ID", "L pole", "L att ht", "R pole", "R att ht", "Conductor", "Sag", "Span", "Temperature", "MES/RS", "Tension", "Tension Units", "Segment", "Actual no wind tens", "Min clearance @ Ch", "Blowout"}
            Dim ss0 As String
            Dim sInserts() As String = {"Circuit ID", "Conductor", "Sag", "Span", "Temperature", "MES/RS", "Tension", "Actual No Wind Tens"}
            Dim sInserts1() As String = {"Circuit ID", "Conductor", "Sag", "Span", "Temperature", "MES/RS"}
            Dim sToRemove() As String
            ' Under the stress-strain module, only the six headings of sInserts1 can be dropped,
            ' so Tension and Actual no wind tens stay as headings.
            If UsingStressStrainModule Then
                ReDim sToRemove(sInserts1.Length - 1)
                Array.Copy(sInserts1, sToRemove, sInserts1.Length)
            Else
                ReDim sToRemove(sInserts.Length - 1)
                Array.Copy(sInserts, sToRemove, sInserts.Length)
            End If
            For Each ss0 In sToRemove
                If Not DetailstoPrint.Contains(ss0) Then
                    ' Scanning from the end, a match is removed by shifting the later headings
                    ' left and shrinking the array by one. The = test follows Option Compare Text,
                    ' so the label "Actual No Wind Tens" removes the heading "Actual no wind
                    ' tens".
                    For k = x.Length - 1 To 0 Step -1
                        If x(k) = ss0 Then
                            For i = k To x.Length - 2
                                x(i) = x(i + 1)
                            Next
                            ReDim Preserve x(x.Length - 2)
                        End If
                    Next
                End If
            Next

            For i = 0 To x.Length - 1
                dt.Columns.Add(x(i))
                Select Case x(i)
                    ' These columns are typed Single, so the DataTable converts the strings added
                    ' later. For example, "12.5" is stored as 12.5.
                    Case "L att ht", "R att ht", "Sag", "Span", "Temperature", "MES/RS", "Actual no wind tens"
                        dt.Columns(x(i)).DataType = GetType(Single)
                    Case "Blowout"
                        dt.Columns(x(i)).DataType = GetType(Single)
                End Select
            Next

            With CCTRepData
                .Cnt = x.Length
                Dim spanlist() As DataRow
                Dim sseg As String
                For Each CCTseg As CCTDetails In Common_Variables.CCTSegs
                    If CCTseg.UpliftCheckonly = True Then
                        Continue For
                    End If
                    ' s has room for 26 values and is trimmed to the n actually filled before it
                    ' is added.
                    ReDim s(25)
                    Dim n As Int16 = 0

                    sseg = CCTseg.Segment

                    spanlist = dt_segments.Select("strainsect='" & sseg & "'")

                    ' The attachment heights are rounded to 2 decimals before they are written.
                    CCTseg.Latt = Math.Round(CCTseg.Latt, 2)
                    CCTseg.Ratt = Math.Round(CCTseg.Ratt, 2)
                    If DetailstoPrint.Contains("Circuit ID") Then
                        s(n) = CCTseg.Label.ToString
                        n += 1
                    End If

                    ' The left and right poles and attachment heights are always written, in this
                    ' order.
                    Dim v() As String = {CCTseg.LPole.ToString, CCTseg.Latt.ToString, CCTseg.RPole.ToString, CCTseg.Ratt.ToString}
                    For Each ss0 In v
                        s(n) = ss0
                        n += 1
                    Next
                    If DetailstoPrint.Contains("Conductor") Then
                        s(n) = CCTseg.Cond.ToString
                        n += 1
                    End If
                    If DetailstoPrint.Contains("Sag") Then
                        s(n) = CCTseg.Sag.ToString
                        n += 1
                    End If
                    If DetailstoPrint.Contains("Span") Then
                        s(n) = CCTseg.SpanLength.ToString
                        n += 1
                    End If
                    If DetailstoPrint.Contains("Temperature") Then
                        s(n) = CCTseg.Temp.ToString
                        n += 1
                    End If
                    If DetailstoPrint.Contains("MES/RS") Then
                        s(n) = spanlist(0).Item("mes").ToString
                        n += 1
                    End If
                    If DetailstoPrint.Contains("Tension") Then
                        s(n) = spanlist(0).Item("tension").ToString
                        n += 1
                    End If
                    ' Tension units and the segment ID are always written, after the optional
                    ' tension value.
                    Dim v0() As String = {spanlist(0).Item("tensionunits").ToString, CCTseg.Segment.ToString}
                    For Each ss0 In v0
                        s(n) = ss0
                        n += 1
                    Next

                    If DetailstoPrint.Contains("Actual No Wind Tens") Then
                        s(n) = CCTseg.ActTens.ToString
                        n += 1
                    End If

                    ' The minimum clearance is written as "height @ chainage", taken from Y and X.
                    If CCTseg.MinClearanceXY.X.ToString = "" Then
                        s(n) = ""
                    Else : s(n) = CCTseg.MinClearanceXY.Y.ToString & " @ " & CCTseg.MinClearanceXY.X.ToString
                    End If
                    n += 1

                    If UsingStressStrainModule Then
                        s(n) = "N/A"
                    Else : s(n) = CCTseg.Blowout.ToString
                    End If
                    n += 1
                    ' Rows.Add fills the columns in order from these n values.
                    ReDim Preserve s(n - 1)

                    dt.Rows.Add(s)
                Next
                .dt = dt.Copy

                ReDim .Heads(.Cnt - 1)
                x.CopyTo(.Heads, 0)
            End With

            Return CCTRepData

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    'this routine simplifies the adding of data and formatting to the table
    Private Sub AddaRow(ByRef tabl As Table, ByVal bSmall As Boolean, ByVal LastColumnSmall As Boolean, ParamArray things() As String)
        ' Adds one row and writes things into its cells in order. The table's columns set how many
        ' cells the row has. bSmall gives every cell the norm-sml style; LastColumnSmall gives it
        ' only to the last cell. For example, with three values and only LastColumnSmall set, just
        ' cell 2 is small.
        Try
            Dim row As Row = tabl.AddRow
            Dim n As Int16
            Dim cell As Cell
            For n = 0 To things.Length - 1
                If Not IsDBNull(things(n)) Then
                    cell = row.Cells(n)
                    ' Appending "" turns a Nothing value into an empty paragraph.
                    cell.AddParagraph(things(n) & "")
                    If bSmall = True Or ((n = things.Length - 1) And LastColumnSmall = True) Then
                        cell.Style = "norm-sml"
                    End If
                End If

            Next n
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub AddHeaderRow(ByRef tabl As Table, ByVal bSmall As Boolean, ParamArray things() As String)
        Try
            Dim row As Row
            row = tabl.AddRow
            row.Shading.Color = Colors.PaleGreen 'lightgreen
            ' HeadingFormat makes MigraDoc repeat this row at the top of each page the table runs
            ' onto.
            row.HeadingFormat = True
            Dim n As Int16
            Dim cell As Cell
            For n = 0 To things.Length - 1
                If Not IsDBNull(things(n)) Then
                    cell = row.Cells(n)
                    cell.AddParagraph(things(n) & "")
                    ' norm-c-sml and norm-c are the centred styles from clsMisc.DefineStyles, used
                    ' through modMisc.DefineStyles.
                    If bSmall = True Then
                        cell.Style = "norm-c-sml"
                    Else : cell.Style = "norm-c"
                    End If
                End If

            Next n
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Function CompactPoleList(ByVal sSeg As String) As String
        Try
            Return sSeg
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function

    Public Function SetPrintSpanDetails(Optional bShow As Boolean = False) As Boolean
        'If we've been though here before, the user's selection is stored in the List(Of String) DetailstoPrint
        Try

            'they can choose to show the form even if they'd rather not see it again
            If bShow = True OrElse Not DetailstoPrint.Contains("don't show") Then
                ' A Nothing ReturnValue leaves DetailstoPrint as it is and returns False to the
                ' caller. Otherwise the dialog's list replaces DetailstoPrint as a whole. An
                ' exception is shown and returns False.
                Dim sfi As New frmSpanDetails
                sfi.ShowDialog()
                If IsNothing(sfi.ReturnValue) Then Return False
                DetailstoPrint = sfi.ReturnValue
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Makes one tip load PDF per chosen pole in a folder and returns the folder's path, from which
    ''' Printout appends every .pdf. With SaveIndivs the user picks the folder; otherwise it is a
    ''' new GUID-named folder under the temp path. If the folder dialog is cancelled, SelectedPath
    ''' is empty, CreateDirectory throws, and Nothing is returned.
    ''' </summary>
    Private Function GenerateTiploadReports(ByVal SaveToExcel As Boolean, Optional aLst As List(Of String) = Nothing, Optional SaveIndivs As Boolean = False) As String
        Try
            'When we call the routine to get the Tipload results we want to append the PDF to the list
            'of results so that it is all contained in one file and we only are presented with one file to save/print etc
            Dim mspdf As MemoryStream = New MemoryStream

            Dim path As String
            If SaveIndivs = True Then
                Dim ss As New System.Windows.Forms.FolderBrowserDialog
                With ss
                    .ShowDialog()
                    path = .SelectedPath
                End With
            Else : path = System.IO.Path.GetTempPath & System.Guid.NewGuid.ToString
            End If
            System.IO.Directory.CreateDirectory(path)

            ' The results table is built once, with ID and Detail1 to Detail50. Later calls only
            ' clear its rows.
            If dtTipsResults.Columns.Count > 0 Then
                dtTipsResults.Clear()
            Else
                With dtTipsResults.Columns
                    .Add("ID")
                    Dim n As Int16
                    For n = 1 To 50
                        .Add("Detail" & n.ToString)
                    Next
                End With
            End If
            TipLoad_EachPole(aLst, path)
            'leave a blank line
            drTipsResults = dtTipsResults.NewRow
            ' A blank row and a timestamp row close the results before the optional Excel summary.
            drTipsResults.Item(0) = ""
            dtTipsResults.Rows.Add(drTipsResults)
            drTipsResults = dtTipsResults.NewRow
            drTipsResults.Item(0) = "Generated " & Now.ToShortDateString & " " & Now.ToShortTimeString
            dtTipsResults.Rows.Add(drTipsResults)
            If SaveToExcel Then GenerateExcelSummary()
            Return path

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function
    ''' <summary>
    ''' These are shared by GenerateTiploadReports, TipLoad_EachPole, InsertRecordIntoResultsDB and
    ''' GenerateExcelSummary. drTipsResults is the row under construction: TipLoad_EachPole creates
    ''' it and InsertRecordIntoResultsDB fills and adds it.
    ''' </summary>
    Dim dtTipsResults As New DataTable
    Dim drTipsResults As DataRow

    ''' <summary>
    ''' For each pole (all poles when aLst is Nothing, otherwise the listed IDs), this computes the
    ''' tip load into sPath\id.pdf, adds a results row, and saves the returned stream beside the PDF
    ''' with a .pnwx extension. An exception ends the loop for the remaining poles.
    ''' </summary>
    Private Sub TipLoad_EachPole(ByVal aLst As List(Of String), ByVal sPath As String)
        Try
            Dim aRes As Object
            Dim sres As String
            Dim mspdf As MemoryStream
            Dim drRead As DataRow

            For Each drRead In dt_profpoles.Rows
                If (Not IsNothing(aLst) AndAlso aLst.Contains(drRead.Item("id"))) Or
                        IsNothing(aLst) Then

                    Dim tmp As String = sPath & "\" & drRead.Item("id") & ".pdf"

                    If UsingStressStrainModule Then
                        '06Sep19: if the tiploads being lodged are external tipload calcs, then we need to use those
                    ElseIf drRead.Item("ExternalTiploadcalc") Then
                        aRes = ProfileFunctions.modTiploadStuff.GetTiploadResult_ExistingExternal_WPF(drRead.Item("id"), tmp)
                    Else
                        aRes = ProfileFunctions.modTiploadStuff.GetTiploadResult_New_WPF(drRead, tmp)
                    End If
                    sres = aRes.item1
                    drTipsResults = dtTipsResults.NewRow
                    ' DataTable column names match without regard to case, so "id" finds the "ID"
                    ' column.
                    drTipsResults.Item("id") = drRead.Item("id")
                    InsertRecordIntoResultsDB(sres)
                    mspdf = aRes.item2
                    PNWCommon.modVarious.SaveAstreamToAfile(tmp.Replace(".pdf", ".pnwx"), mspdf)
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub GenerateExcelSummary()
        Try
            clsMisc.SaveDTtoExcel(dtTipsResults, ProfileFunctions.modCommonStuff.ProjTitle & " Tipload Summary.xlsx", ProfileFunctions.modCommonStuff.ProjTitle)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Strips the listed markup, splits the text at "&lt;br&gt;", and writes each non-blank trimmed
    ''' line into Detail1, Detail2 and so on, since column 0 holds the ID. Then the row is added.
    ''' For example, "&lt;B&gt;Pole A&lt;/b&gt;&lt;br&gt; &lt;br&gt;Load 3 kN" fills Detail1 with
    ''' "Pole A" and Detail2 with "Load 3 kN".
    ''' </summary>
    Private Sub InsertRecordIntoResultsDB(ByVal str1 As String)
        Try
            Dim ss() As String = {"<font style='font-size:x-small'><i>Resultant loads:</i>", "<B>", "</b>", "<font style='color:green'>", "</font>"}
            Dim s As String
            For Each s In ss
                str1 = str1.Replace(s, "")
            Next
            Dim sar As String() = Split(str1, "<br>")
            Dim r As Int16 = 0
            For Each s In sar
                s = s.Trim
                If s.Length > 0 Then
                    r += 1
                    drTipsResults.Item(r) = s
                End If
            Next
            dtTipsResults.Rows.Add(drTipsResults)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Under the stress-strain module, the pole's tip table is loaded first, so the project written
    ''' next is built from the current tip table.
    ''' </summary>
    Friend Function CreateAtiploadStream0(dr As DataRow) As MemoryStream
        '05Apr19
        If UsingStressStrainModule Then
            LoadTipTable(dr.Item("id"), -10000, True)
        End If
        Dim mstream = SaveAsTiploadProjectStream0(dr)
        Return mstream
    End Function


    ''' <summary>
    ''' Writes the pole as a tipload_project XML document into a memory stream. It holds the pole's
    ''' size, type and orientation as attributes, stay 1 from the pole row with stay 2 zeroed, the
    ''' pole-mounted plant when one is named, the pole type's data, and a ccts element. On an
    ''' exception the message is shown and Nothing is returned.
    ''' </summary>
    Friend Function SaveAsTiploadProjectStream0(ByVal drThePole As DataRow) As MemoryStream
        Try
            '29Apr20
            'create the text file. See Tipload.29Apr for an example
            Dim tipdoc As New Xml.XmlDocument
            Dim drPole As DataRow = drThePole
            ' This local Polea holds the pole's ID and hides the module's Polea field within this
            ' function.
            Dim Polea As String = drPole.Item("id")
            Dim root As Xml.XmlElement = tipdoc.CreateElement("tipload_project")

            With root
                .SetAttribute("saved", Now())
                .SetAttribute("title", Polea)
                .SetAttribute("ht", drPole.Item("heightag"))
                .SetAttribute("length", drPole.Item("length"))
                .SetAttribute("sink", drPole.Item("sunk"))
                ' Missing values fall back as follows: diam becomes "", poletype becomes "User
                ' Defined", and orient becomes "0".
                If IsDBNull(drPole.Item("diam")) Then
                    .SetAttribute("diam", "")
                Else : .SetAttribute("diam", drPole.Item("diam"))
                End If
                Dim s As String = ""
                If Not (IsDBNull(drPole.Item("structure"))) Then
                    s = drPole.Item("structure")
                    .SetAttribute("poletype", s)
                Else : .SetAttribute("poletype", "User Defined")
                End If
                If Not (IsDBNull(drPole.Item("strorient"))) Then
                    .SetAttribute("orient", drPole.Item("strorient"))
                Else : .SetAttribute("orient", "0")
                End If
                SaveElem(root, "stay1_dir", drPole.Item("staydir"))
                SaveElem(root, "stay1_angle", drPole.Item("stayangle"))
                SaveElem(root, "stay1_att_ht", drPole.Item("stayht"))
                SaveElem(root, "stay1_checked", drPole.Item("stayed"))
                SaveElem(root, "stay2_dir", "0")
                SaveElem(root, "stay2_angle", "0")
                SaveElem(root, "stay2_att_ht", "0")
                SaveElem(root, "stay2_checked", False)
                If Not IsDBNull(drPole.Item("poleMountPlant")) AndAlso drPole.Item("poleMountPlant").ToString.Length > 0 Then
                    SaveElem(root, "plant1", drPole.Item("poleMountPlant"))
                    SaveElem(root, "plant_attht", drPole.Item("plantAttachHt"))
                    SaveElem(root, "plant_dir", drPole.Item("plantOrient"))
                    SaveElem(root, "plant_checked", True)
                End If

                ' The pole type's data is added only when the pole row names a structure.
                If s <> "" Then

                    Dim xmlpole As XmlElement = tipdoc.CreateElement("poletype")
                    xmlpole = TiploadModel.modCommonFunctions.SavePoleTypeData(s, xmlpole, tipdoc)

                    If Not IsNothing(xmlpole) Then .AppendChild(xmlpole)
                End If
                Dim dt As New DataTable
                dt = PutCCTsinTipload0()
                'save the port_rtg and stbd_rtg data
                Dim element, Cct As XmlElement, ColNam, str1 As String
                Dim i As Int16
                element = tipdoc.CreateElement("ccts")
                For Each drRead As DataRow In dt.Rows
                    ' Only tip-table rows with an angle become cct elements. Each column becomes a
                    ' child element named after the column.
                    If drRead.Item("angle").ToString <> "" Then
                        Cct = tipdoc.CreateElement("cct")
                        For i = 0 To dt.Columns.Count - 1
                            Try
                                ColNam = dt.Columns(i).ColumnName
                                ' Column names are made usable as XML element names by changing
                                ' spaces to underscores and dropping "%". For example, "port rtg
                                ' %" becomes "port_rtg_".
                                ColNam = ColNam.Replace(" ", "_")
                                ColNam = ColNam.Replace("%", "")
                                Dim oot As XmlElement = tipdoc.CreateElement(ColNam)
                                oot.InnerText = drRead(i) & ""
                                Cct.AppendChild(oot)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        Next
                        element.AppendChild(Cct)
                    End If
                Next
                root.AppendChild(element)
            End With
            tipdoc.AppendChild(root)

            Dim mstream As New MemoryStream()

            ' After Save, the stream's Position is at the end of the XML.
            tipdoc.Save(mstream)
            Return mstream

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Treats a null or empty value as "0" and stores it as an attribute of root.
    ''' </summary>
    Friend Sub SaveElem0(root As Xml.XmlElement, key As String, value As Object)
        Try
            Dim ss As String
            If IsDBNull(value) OrElse value.ToString.Length = 0 Then
                ss = "0"
            Else : ss = value.ToString
            End If
            root.SetAttribute(key, ss)
        Catch ex As Exception
            MsgBox("error with " & key & vbCrLf & ex.Message)
        End Try
    End Sub
    Friend Sub SaveElem(root As Xml.XmlElement, key As String, value As Object)
        ProfileFunctions.modProfile.SaveElem(root, key, value)
    End Sub

    ''' <summary>
    ''' Returns a copy of tTipTable, so changes made to the result leave the shared table as it was.
    ''' On an exception it returns Nothing.
    ''' </summary>
    Friend Function PutCCTsinTipload0() As DataTable
        Try
            Dim dt As New DataTable
            dt = ApiModel.TipTable
            dt = tTipTable.Copy
            Return dt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "PutinStrings")
        End Try
    End Function

    ''' <summary>
    ''' The wire count is the number of ";"-separated entries in the construction's attachOutreach.
    ''' For example, "0.5;0;-0.5" gives 3, and an empty string gives 1. An unknown construction or
    ''' any other exception gives 0.
    ''' </summary>
    Friend Function NumWiresConstr(ByRef Constr As String) As Int16
        'goes through the constrgrid to find the definition of this construction and totals the number of wires
        Try
            Dim aConstr As Structures.aConstr = Structures.ConstrDB(Constr)
            Dim a() As String = aConstr.attachOutreach.Split(";"c)
            Return a.Count
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Sub CreateProfileDBTables0()
        ProfileFunctions.modCreateDTs.CreateProfileDBTables(False)
    End Sub

    ''' <summary>
    ''' Clears every segment table, the segment XML, the external tip loads, and the circuit lists,
    ''' then blanks the segment of each construction. Poles and ground stay.
    ''' </summary>
    Friend Sub DeleteAllSegments()
        dt_segments.Rows.Clear()
        dt_seg_attpt.Rows.Clear()
        Dt_seg_temps.Rows.Clear()
        Dt_cctLabels.Rows.Clear()
        SegXML.Clear()
        ExternalTiploads.Clear()
        Common_Variables.CCTSegs.Clear()
        Common_Variables.collCCTlabels.Clear()

        RemoveSegmentsFromConstructions()

    End Sub

    Private Sub RemoveSegmentsFromConstructions()
        Try
            For Each dr As DataRow In dt_constr.Rows
                dr.Item("segment") = ""
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Friend Sub RenamePole(NewPoleID As String, OldPoleID As String)
        ProfileFunctions.modProfile.RenamePole(NewPoleID, OldPoleID)
    End Sub


    Friend Sub RenamePolesInSequence()
        Try
            Dim aLst(-1) As String
            Dim fmrn As New frmPolesInOrder
            ' This lets the WPF window opened from this WinForms code take keyboard input.
            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(fmrn)
            ' Closing the window without OK renames nothing.
            If fmrn.ShowDialog() = False Then Exit Sub
            Dim s As String = fmrn.Prefix
            Dim StNum As Long = fmrn.StartNumber

            Dim drRead As DataRow, OldID, NewID As String
            Dim dvx As New DataView
            ' Poles are renamed in chainage order. Changing an id does not move a row in this
            ' view, because the view is sorted on distance.
            dvx.Table = dt_profpoles
            dvx.Sort = "distance ASC"

            Dim i As Int16
            For i = 0 To dvx.Count - 1
                drRead = dvx.Item(i).Row
                OldID = drRead.Item("id")
                ' The new ID is the prefix followed by the start number plus the position. For
                ' example, prefix "P" and start 10 give P10, P11, P12 and so on. The row's id
                ' changes first, and then RenamePole gets both the new and the old ID.
                NewID = s & (StNum + i).ToString()
                drRead.Item("id") = NewID
                RenamePole(NewID, OldID)
            Next
            MsgBox("Rename completed", MsgBoxStyle.Information, "Rename Poles")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

End Module
