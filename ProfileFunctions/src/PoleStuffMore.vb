' Keeps the shared attachment-point table dt_seg_attpt in step with the shared pole table
' dt_profpoles, and builds a tipload summary for display. Pole distances are copied onto
' attachment rows as chainages. For one section, rows lying before the left boundary pole or
' beyond the right one are flagged as not included rather than deleted. Poles in the gap between a
' boundary pole and the section's nearest existing attachment are added as new rows, with heights
' from GetNewAttHt. Each public routine catches its own errors and shows them in a message box
' titled with the assembly and method name instead of rethrowing.
Imports ProfileDataCalcs
Imports ProfilerTables3
Imports TiploadModel

Public Module PoleStuffMore

    ''' <summary>
    ''' Each attachment row is matched to its pole by id, and its chain takes that pole's distance;
    ''' only the first matching pole is used.
    ''' </summary>
    Public Sub UpdatePoleChainages1()
        Try

            For Each attpt As DataRow In dt_seg_attpt.Rows
                Dim rw = dt_profpoles.Select(("id='" & attpt!id & "'"))
                ' A missing pole id is skipped, so later rows still get their chainage.
                If rw.Length > 0 Then attpt!chain = rw(0)!distance
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Poles are sorted by ascending distance, so the last index holds the greatest chainage. An
    ''' empty pole table gives index -1, and with no handler here the exception reaches the caller.
    ''' </summary>
    Public Function ChainageOfLastPole() As Single
        Dim ds = dt_profpoles.Select(Nothing, "distance")
        ChainageOfLastPole = ds(dt_profpoles.Rows.Count - 1)!distance
    End Function

    ''' <summary>
    ''' Example: with LeftPole at 100, section rows at 150 and 230, and poles at 100 and 120, no row
    ''' is excluded and poles 100 and 120 are added with chains 100 and 120, since the filter is
    ''' distance &gt;= 100 and &lt; 150.
    ''' </summary>
    Public Sub FixAttPtsBeforeLeftPole(strsection As String, LeftPole As String)

        Try
            Dim attrws = dt_seg_attpt.Select("strsection='" & strsection & "'", "chain")
            Dim LeftPoleCh = GetPoleCh(LeftPole)
            For i As Int16 = attrws.Count - 1 To 0 Step -1
                If attrws(i)!chain < LeftPoleCh Then
                    attrws(i)!include = False
                End If
            Next
            ' The minimum covers every row of the section, including any just flagged as not
            ' included. A section with no rows makes Min throw, and the handler below reports it.
            Dim EarliestCh = (From row In dt_seg_attpt Where row!strsection = strsection Select CSng(row!chain)).Min
            Dim extrarws As DataRow()
            ' Invariant culture keeps a '.' decimal separator in the filter text, which the
            ' DataTable expression parser expects whatever the machine's locale.
            extrarws = dt_profpoles.Select("distance>=" & Convert.ToString(LeftPoleCh, System.Globalization.CultureInfo.InvariantCulture) & " AND distance<" & Convert.ToString(EarliestCh, System.Globalization.CultureInfo.InvariantCulture), "distance")
            For Each extrarw In extrarws
                Dim attrw = dt_seg_attpt.NewRow
                attrw!id = extrarw!id
                attrw!strsection = strsection
                attrw!include = True
                attrw!chain = extrarw!distance
                ' The height is computed from LeftPole, not from the added pole, so every added
                ' row gets the same attht.
                attrw!attht = GetNewAttHt(LeftPole)
                dt_seg_attpt.Rows.Add(attrw)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' The tuple applies only when its DefaultType has a value; otherwise the module defaults are
    ''' used. Type 1: pole height minus offset 1, e.g. 12.5 - 1.2 = 11.3. Type 2: the lowest
    ''' attachment on this pole in other sections minus offset 1, e.g. 10.0 - 0.6 = 9.4, or pole
    ''' height minus offset 2 when no such attachment exists. Type 3: offset 1 as an absolute
    ''' height. Any other type gives 0.
    ''' </summary>
    Public Function GetNewAttHt(PoleID As String, Optional UseThisType As (DefaultType As Int16?, DefaultAttHt1 As Single?, DefaultAttHt2 As Single?) = Nothing) As Single
        Try
            Dim definettype As Int16
            Dim defaultAttHt1 As Single
            Dim defaultAtthg2 As Single?
            Dim newattht As Single
            If Not IsNothing(UseThisType.DefaultType) Then
                definettype = CInt(UseThisType.DefaultType)
                defaultAttHt1 = CSng(UseThisType.DefaultAttHt1)
                defaultAtthg2 = UseThisType.DefaultAttHt2
            Else
                definettype = CInt(DefAttHtType)
                defaultAttHt1 = DefAttHeight
                defaultAtthg2 = DefAttHt2
            End If
            ' An unknown PoleID makes the index fail. The handler then exits and the function
            ' returns Single's default of 0.
            Dim ph = CSng(dt_profpoles.Select(("id='" + PoleID + "'"))(0)!heightag)
            newattht = 0
            Select Case definettype
                Case 1
                    newattht = ph - defaultAttHt1
                Case 2
                    Dim lowestAttHt = GetLowestAttHt(PoleID)
                    If lowestAttHt = 0 Then
                        Dim PoleAttHt As Single?
                        PoleAttHt = If(defaultAtthg2 Is Nothing, Nothing, ph - defaultAtthg2)
                        newattht = CSng(PoleAttHt)
                    Else
                        newattht = lowestAttHt - defaultAttHt1
                    End If
                Case 3
                    newattht = defaultAttHt1
                Case Else
                    newattht = 0
            End Select
            GetNewAttHt = Math.Round(newattht, 2)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Excludes the current segment when one is set, so type 2 heights are measured against other
    ''' sections only. It returns 0 both when no row matches and on error, and GetNewAttHt treats
    ''' either case as no existing attachment.
    ''' </summary>
    Private Function GetLowestAttHt(poleID As String) As Single
        Try
            Dim dvattposn As New DataView
            dvattposn.Table = dt_seg_attpt
            Dim filter = "id='" & poleID & "'"
            If CurrentSegmentID <> "" Then
                filter = filter & " AND strsection<>'" & CurrentSegmentID & "'"
            End If
            dvattposn.RowFilter = filter
            dvattposn.Sort = "attht ASC"
            If dvattposn.Count = 0 Then
                Return 0
            End If
            Return dvattposn(0).Row!attht
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' This mirrors FixAttPtsBeforeLeftPole at the right end. Example: section rows at 0 and 80,
    ''' RightPole at 200, poles at 120 and 200; both poles are added because the filter is distance
    ''' &gt; 80 and &lt;= 200.
    ''' </summary>
    Public Sub AdjustAttPtsAfterLast(strsection As String, RightPole As String)

        Try
            Dim attrws = dt_seg_attpt.Select("strsection='" & strsection & "'", "chain")
            Dim RightPoleCh = GetPoleCh(RightPole)
            For i As Int16 = attrws.Count - 1 To 0 Step -1
                If attrws(i)!chain > RightPoleCh Then
                    attrws(i)!include = False
                End If
            Next

            ' As with Min, an empty section makes Max throw.
            Dim LastCh = (From row In dt_seg_attpt Where row!strsection = strsection Select CSng(row!chain)).Max
            Dim extrarws As DataRow()
            extrarws = dt_profpoles.Select(("distance>" & Convert.ToString(LastCh, System.Globalization.CultureInfo.InvariantCulture) & " AND distance<=" & Convert.ToString(RightPoleCh, System.Globalization.CultureInfo.InvariantCulture)), "distance")
            For Each extrarw In extrarws
                Dim attrw = dt_seg_attpt.NewRow
                attrw!id = extrarw!id
                attrw!strsection = strsection
                attrw!include = True
                attrw!chain = extrarw!distance
                attrw!attht = GetNewAttHt(RightPole)
                dt_seg_attpt.Rows.Add(attrw)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#Region "Display Tiploads Summary"

    ''' <summary>
    ''' GetTiploads must run before FullResults is read. Each entry of FullResults becomes one grid
    ''' row, and absent keys leave the matching cells DBNull. Assigning dr a new row does not
    ''' disturb the outer For Each, which keeps its own enumerator.
    ''' </summary>
    Public Sub DisplayTiploadsSummary()
        Try
            Dim dtres As New DataTable
            With dtres.Columns
                .Add(New DataColumn("Pole ID", GetType(String)))
                .Add(New DataColumn("Load Case", GetType(String)))
                .Add(New DataColumn("Tipload", GetType(Single)))
                .Add(New DataColumn("Direction", GetType(Int16)))
                .Add(New DataColumn("% Loaded", GetType(Int16)))
                .Add(New DataColumn("Result", GetType(String)))
                .Add(New DataColumn("Uneven Spans Ratio", GetType(Single)))
            End With
            For Each dr As DataRow In dt_profpoles.Rows
                Dim id = CStr(dr!id)
                Dim pd As PoleDetails = PolesDet(id)
                pd.GetTiploads(dr!externaltiploadcalc)
                Dim resultsdict = pd.FullResults
                For Each kvp In resultsdict
                    Dim vals As Dictionary(Of String, Object) = kvp.Value
                    dr = dtres.NewRow
                    ' DataRow column lookup by name ignores case, so "pole id" matches the "Pole
                    ' ID" column.
                    dr("pole id") = id
                    dr("load case") = vals("loadname")
                    dr("tipload") = vals("load")
                    dr("direction") = vals("direction")
                    If vals.ContainsKey("%hor") Then
                        dr("% loaded") = vals("%hor")
                    End If
                    If vals.ContainsKey("result") Then
                        dr("result") = vals("result")
                    End If
                    If pd.UnevenSpans Then
                        dr("uneven spans ratio") = Math.Round(pd.UnevenRatio, 2)
                    End If
                    dtres.Rows.Add(dr)
                Next

            Next

            Dim frm As New PoleTipsSummary.PoleTipsSummary
            ' Lets the WPF window receive keyboard input when it is opened from a Windows Forms
            ' host.
            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(frm)
            frm.SourceTable = dtres
            frm.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


#End Region
End Module
