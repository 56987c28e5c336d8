''' <summary>
''' Tip loads of the profile's poles: the circuits at a pole put into the tip-load table, and a
''' pole's tip-load project (new from the profile, or the external one saved with it) calculated
''' through the tip-load model (TiploadModel), with its PDF report where a file is given.
''' </summary>
Public Module modTiploadStuff
    ''' <summary>Set while the tip-load window is being opened from the poles window.</summary>
    Public AboutToOpenTipload As Boolean

    ''' <summary>
    ''' Refills tTipTable with one circuit for each span that meets the pole in each strain
    ''' section, pointing at the pole at the other end. Temp -10000 means no stress-strain case;
    ''' otherwise the section's temperature row with that value (which under stress-strain holds the
    ''' conductor's tension) gives the tension, weight and diameter. The export takes the same rows.
    ''' </summary>
    Public Sub LoadTipTable(PoleID As String, Temp As Single, ForExport As Boolean)
        tTipTable = apiModel.TipTable()
        For Each att As DataRow In dt_seg_attpt.Select("id='" & PoleID.Replace("'", "''") & "' AND include")
            Dim seg As String = CStr(att("strsection"))
            Dim segrow As DataRow = dt_segments.Select("strainsect='" & seg.Replace("'", "''") & "'")(0)
            Dim pts() As DataRow = dt_seg_attpt.Select("strsection='" & seg.Replace("'", "''") & "' AND include", "chain")
            Dim i As Integer = Array.IndexOf(pts, att)
            For Each j In {i - 1, i + 1}
                If j < 0 OrElse j >= pts.Length Then Continue For
                Dim other As DataRow = pts(j), r As DataRow = tTipTable.NewRow
                Dim span As Single = ProfileCommon.GetSpanLen(PoleID, CStr(other("id")), False)
                r("Include") = True
                r("Circuit ID") = seg & " to " & CStr(other("id"))
                r("Angle") = PNWCommon.Util.GetAngleEN(PoleID, CStr(other("id")), dt_profpoles)
                r("Conductor") = segrow("conductor")
                r("Num Conductors") = segrow("numconds")
                r("Attach Ht") = att("attht")
                r("Span Length") = span
                r("MES") = If(CSng(segrow("mes")) > 0, segrow("mes"), span)
                r("vertical") = GroundLine.GroundHeightAtChainage(CSng(other("chain"))) + CSng(other("attht")) -
                    (GroundLine.GroundHeightAtChainage(CSng(att("chain"))) + CSng(att("attht")))
                r("strsect") = seg
                r("sectlen") = ProfileCommon.GetSegmentLength(seg)
                r("tenstype") = segrow("tensionunits")
                r("tensvalue") = segrow("tension")
                If Temp <> -10000 Then
                    r("tensvalue") = Temp
                    For Each t As DataRow In Dt_seg_temps.Select("strsection='" & seg.Replace("'", "''") & "' AND temp=" & Temp.ToString(Globalization.CultureInfo.InvariantCulture))
                        r("weight") = t("wt") : r("diam") = t("diam")
                    Next
                End If
                tTipTable.Rows.Add(r)
            Next
        Next
    End Sub

    ''' <summary>The tip loads of a pole from its circuits in the profile: text, project stream, results.</summary>
    Public Function GetTiploadResult_New_WPF(dr As DataRow, PDFfile As String) As (String, IO.MemoryStream, Dictionary(Of String, Object))
        LoadTipTable(CStr(dr("id")), -10000, False)
        Return CalcTipload(CreateAtiploadStream(dr), PDFfile)
    End Function

    ''' <summary>The tip loads of a pole from the external tip-load project saved for it.</summary>
    Public Function GetTiploadResult_ExistingExternal_WPF(PoleID As String, PDFfile As String) As (String, IO.MemoryStream, Dictionary(Of String, Object))
        Dim x As PNWCommon.modVarious.XMLfilecontents = ExternalTiploads(PoleID)
        Return CalcTipload(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(x.filecontents)), PDFfile)
    End Function

    Private Function CalcTipload(ms As IO.MemoryStream, PDFfile As String) As (String, IO.MemoryStream, Dictionary(Of String, Object))
        Dim model As New TiploadModel.clsTiploadModel(apiModel) With {.TipReportsFromProfile = True}
        ms.Position = 0
        model.OpenTiploadFile(ms, False)
        Dim res = model.CalcTiploadForAllCases()
        If PDFfile <> "" Then
            Dim rep As New TiploadModel.clsPDFReport(model, apiModel) With {.PDFFilename = PDFfile}
            rep.GeneratePDFReport()
        End If
        ms.Position = 0
        Return (res.Item1, ms, res.Item2)
    End Function

    ''' <summary>Keeps a pole's tip-load project, edited in the tip-load window, with the profile.</summary>
    Public Sub SaveToExternalTiploadsCollection(ms As IO.MemoryStream, PoleID As String)
        ms.Position = 0
        Dim x As New PNWCommon.modVarious.XMLfilecontents With {.ID = PoleID, .filecontents = New IO.StreamReader(ms).ReadToEnd}
        If ExternalTiploads.Contains(PoleID) Then ExternalTiploads.Remove(PoleID)
        ExternalTiploads.Add(x, PoleID)
    End Sub
End Module
