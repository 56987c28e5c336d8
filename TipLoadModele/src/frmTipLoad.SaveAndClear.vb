' Holds the tip-load form's helpers for soil footing strength, pole diameter at a height, the
' point of flex, the circuit grid edits, a reset of the form to defaults and saving a project to
' XML. Clear runs ResetTextboxes, ClearData, ClearCheckboxes, the pole-type selection and
' ClearResults in that order, with bJustClearing set while it runs. Saving goes from SavetoXML
' through SavetoStream, which builds the document with SaveElem, InsertDRintoXML and
' SavePoleTypeData. SavetoXML then writes the text to disk and accepts the changes in dt_Tip.
' Option Compare Text makes the string comparisons and Select Case matches here case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports CustomControls
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Imports BririRex
Imports PNWCommon
Imports PnWCommon2
Imports HtmlRenderer
Imports Structures

Partial Public Class frmTipLoad
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Computes rb = kMax × footing / 1000 × sunk³ / (12 × (ht + 0.75 × sunk)), then scales it by
    ''' the footing factor and rounds to 2 places. For example, kMax 100, footing 600, sunk 1.5 and
    ''' ht 10.5 give 202.5 / 139.5 ≈ 1.45 with a factor of 1. It returns 0 when the soil code is not
    ''' in Soil_table or any step throws.
    ''' </summary>
    Private Function FootingStrength() As Single
        Try
            Dim kp, rb As Single
            ' Single quotes are doubled so that the soil name stays a valid string literal in the
            ' DataTable.Select filter.
            Dim drs() As DataRow = clsBririRex.Soil_table.Select("code='" & cmbSoil.Text.Replace("'", "''") & "'")
            If drs.Count > 0 Then
                kp = drs(0)("kMax_kPa_m")
                rb = kp * txtFooting.ToSingle / 1000 * txtSunk.ToSingle ^ 3 / (12 * (txtHt.ToSingle + 0.75 * txtSunk.ToSingle))
                rb = CSng(Math.Round(rb * txtFootingFactor.ToSingle, 2))
                Return rb
            Else
                Return 0
            End If
        Catch ex As Exception

            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Returns the code unchanged only when StaysDB holds it; Nothing is tested as "" and anything
    ''' unknown yields "".
    ''' </summary>
    Private Function GetStayWireCode(ByVal txt1 As String) As String
        If clsBririRex.StaysDB.Contains(If(txt1, "")) Then
            Return txt1
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Draws a four-point outline on Panel1, rotated by Dir less 90. Points 0 and 1 sit xScale
    ''' either side of the centre, across the direction. Points 2 and 3 lie 2 × yScale out along the
    ''' direction, again xScale either side.
    ''' </summary>
    Private Sub DrawPlant(Dir As Single)
        Try
            Dim p As New Pen(Brushes.BlueViolet, 2)
            Dim yScale, xScale As Single
            Dim width, ht As Short
            width = CShort(Panel1.Width)
            Dim ptp(3) As Point
            Dim height As Single = 1.5
            Dim wid As Single = 1.0
            With Panel1
                ' With the fixed 1.5 by 1.0 proportions, yScale becomes 1/1.5 × 7 ≈ 4.67 and
                ' xScale becomes 7.
                If height >= wid Then
                    yScale = wid / height
                    xScale = 1
                Else
                    yScale = 1
                    xScale = height / wid
                End If
                xScale *= 7
                yScale *= 7
                Dir -= 90
                ' draw teardrop pointing latitudinal direction Dir for DRY (a)
                ptp(0).Y = CInt(width / 2 + Sind(Dir) - 1 * xScale * Sind(Dir + 90))
                ' Both X and Y are offset from width / 2, so the centre lies on the panel's
                ' horizontal midpoint on both axes.
                ptp(0).X = CInt(width / 2 + Cosd(Dir) - 1 * xScale * Cosd(Dir + 90))
                ptp(1).Y = CInt(width / 2 + Sind(Dir) + 1 * xScale * Sind(Dir + 90))
                ptp(1).X = CInt(width / 2 + Cosd(Dir) + 1 * xScale * Cosd(Dir + 90))
                ' NOTE always w/2
                ptp(3).Y = CInt(width / 2 + Sind(Dir) + 2 * yScale * Sind(Dir) - 1 * xScale * Cosd(Dir))
                ptp(3).X = CInt(width / 2 + Cosd(Dir) + 2 * yScale * Cosd(Dir) + 1 * xScale * Sind(Dir))
                ptp(2).Y = CInt(width / 2 + Sind(Dir) + 2 * yScale * Sind(Dir) + 1 * xScale * Cosd(Dir))
                ptp(2).X = CInt(width / 2 + Cosd(Dir) + 2 * yScale * Cosd(Dir) - 1 * xScale * Sind(Dir))
                Using g As Graphics = .CreateGraphics()
                    g.DrawPolygon(p, ptp)
                End Using
            End With
            p.Width = 2
            p.Color = Color.Black
            p.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' calculate the diameter at the height at which the plant is attached
    ''' </summary>
    ''' <param name="plantAttHt">unit in height above ground as measured in the field</param>
    ''' <returns></returns>
    Private Function Diam_at_ht(plantAttHt As Single) As Single
        ' For a catalogue pole, interpolates linearly from butt to tip by plantAttHt / Polea.HtAG
        ' and divides by 1000. For example, butt 300, tip 200, attachment 5 and HtAG 10 give 0.3 −
        ' 0.1 × 0.5 = 0.25. An empty or "User defined" pole uses the converted average diameter
        ' instead.
        Try
            Dim d As Single
            Select Case cmbPoles.Text
                Case "", "User defined"
                    d = api.Conv_inmm2ftm(Polea.AveDiam)
                Case Else
                    Dim Vnew As Object
                    Vnew = clsBririRex.StructuresDB(cmbPoles.Text)
                    Dim sp As modStructures.StructParameters
                    Dim sp2 As modStructures.StructParameters
                    ' A pole code missing from StructuresDB leaves sp as the default
                    ' StructParameters value.
                    If Vnew Is Nothing Then
                        Dim strDummy As modStructures.StructParameters = Nothing
                        sp2 = strDummy
                    Else
                        sp2 = DirectCast(Vnew, modStructures.StructParameters)
                    End If
                    sp = sp2
                    d = sp.diamButtLong / 1000 - (sp.diamButtLong - sp.diamTipLong) / 1000 * (plantAttHt / Polea.HtAG)

            End Select

            ' The result is rounded to 3 places; any failure shows the message and returns 0.
            Return CSng(Math.Round(d, 3))
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Diameter @ ht")
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Converts a stored flex value according to the tiploads/pointflex option. In mode 1 it is a
    ''' fraction of the sinking depth. In mode 2 it is a percentage of the pole length taken from
    ''' the sinking depth, so 10 with length 12.5 and sunk 1.85 gives 1.85 − 1.25 = 0.6. In mode 3
    ''' it is returned as is. Any other option value or an exception falls through to the Single
    ''' default of 0.
    ''' </summary>
    Private Function GetPtFlex(rawvalue As Single) As Single
        Try
            Select Case CShort(api.GetPnWOpt("tiploads", "pointflex"))
                Case 1 ' flex is a fraction of the sinking depth
                    Return CSng(Math.Round(rawvalue * txtSunk.ToSingle, 2))
                Case 2 ' height above ground
                    Dim d As Single = rawvalue / 100 * Polea.Length
                    Return CSng(Math.Round(txtSunk.ToSingle - d, 2))
                Case 3 ' feet from ground
                    Return rawvalue
            End Select
        Catch ex As Exception
        End Try

    End Function

    Private Sub dgCcts_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgCcts.DataError
        Try
            ' Only errors tied to a real column are reported; a negative index gives no message.
            If e.ColumnIndex >= 0 Then
                MsgBox("Data error in column " & e.ColumnIndex & CR _
                       & dgCcts.Columns.Item(e.ColumnIndex).Name & CR & e.Exception.Message _
                       , MsgBoxStyle.Critical, "Tip Load")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub dgCcts_CellLeave(sender As Object, e As DataGridViewCellEventArgs) _
       Handles dgCcts.CellLeave
        ' Turns autocomplete off when a cell is left. A NullReferenceException is ignored without
        ' a message, while other errors are shown.
        Try
            With tb
                .AutoCompleteMode = Windows.Forms.AutoCompleteMode.None
                .AutoCompleteSource = Windows.Forms.AutoCompleteSource.None
            End With
        Catch ex As NullReferenceException
        Catch ex As Exception
            MsgBox("Error in CellLeave" & vbCrLf & ex.Message, vbOKCancel, "Tipload")
        End Try
    End Sub

    Private Sub dgCcts_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
       Handles dgCcts.CellEndEdit
        Try
            Select Case dgCcts.Columns.Item(e.ColumnIndex).Name
                ' A new span length is copied into sectlen every time, but into mes only while mes
                ' is still DBNull, so a value already entered there is kept.
                Case "span length"
                    dgCcts.Rows.Item(e.RowIndex).Cells("sectlen").Value = dgCcts.Rows.Item(e.RowIndex).Cells("span length").Value
                    If IsDBNull(dgCcts.Rows.Item(e.RowIndex).Cells("mes").Value) _
                       Then dgCcts.Rows.Item(e.RowIndex).Cells("mes").Value = dgCcts.Rows.Item(e.RowIndex).Cells("span length").Value
                ' The conductor code is upper-cased before the CondsDB lookup, and a bundled
                ' conductor forces the count to 1.
                Case "conductor"
                    dgCcts.Rows.Item(e.RowIndex).Cells("conductor").Value _
                       = dgCcts.Rows.Item(e.RowIndex).Cells("conductor").Value.ToString.ToUpper
                    If CondsDB.Contains(CType(dgCcts.Rows.Item(e.RowIndex).Cells("conductor").Value, String)) Then
                        If CondsDB(dgCcts.Rows.Item(e.RowIndex).Cells("conductor").Value).bundled Then
                            dgCcts.Rows.Item(e.RowIndex).Cells("num conductors").Value = 1
                        End If
                    End If
                Case Else
            End Select

        Catch ex As Exception
            MsgBox("Error in CellEndEdit" & vbCrLf & ex.Message, vbOKCancel, "Tiploads")
        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Dim rsp As MsgBoxResult = MsgBox("Are you sure you want to clear the project?", MsgBoxStyle.YesNoCancel, "Tipload")
        ' No and Cancel both leave the project untouched.
        If rsp <> MsgBoxResult.Yes Then Exit Sub
        Clear()
    End Sub


    Private Sub Clear()
        Try
            bJustClearing = True

            ' ResetTextboxes runs first so that the default length and sinking depth are in place
            ' before the pole type is reselected.
            ResetTextboxes()
            ClearData()
            ClearCheckboxes()
            bRound = True
            ' The selection is in its own Try, so a failure there (for example an empty pole list)
            ' does not stop ClearResults from running.
            Try
                cmbPoles.SelectedIndex = 0 ' this triggers event handler to draw the default pole type
            Catch ex As Exception
            End Try


            ClearResults()

            bJustClearing = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ResetTextboxes()
        Try
            txtID.Text = ""

            ' Length defaults to the poles/defaultpolelen option, or 12.5. CalcSunk reads
            ' txtLength, so this line must come first.
            txtLength.Text = CStr(api.GetPnWOpt("poles", "defaultpolelen", "12.5"))
            txtSunk.Text = CalcSunk.ToString
            ' Height above ground is length less sinking depth; 12.5 − 1.85 gives 10.65.
            txtHt.Text = CStr(txtLength.ToSingle - txtSunk.ToSingle)
            txtFlex.Text = "0"
            txtStDir.Text = ""
            txtStGnd.Text = ""
            txtStHt.Text = ""
            txtStDir2.Text = ""


            txtStGnd2.Text = ""
            txtStHt2.Text = ""
            txtAveDiam.Text = CStr(api.CalcAveDiam(txtLength.ToSingle, "").ToString)

            txtFace.Clear()
            txtSide.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the circuit rows in dt_Tip and the TipXML collection that SavetoStream later writes
    ''' out.
    ''' </summary>
    Private Sub ClearData()
        Try
            dt_Tip.Rows.Clear()
            TipXML.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ClearCheckboxes()
        Try
            chkStay.Checked = False
            chkSt2.Checked = False
            chkPlant.Checked = False
            chkPlant2.Checked = False
            ' The bStayed flag is reset together with the stay checkboxes.
            bStayed = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The sinking depth is length × sinka + sinkb, from options with defaults .1 and .6, rounded
    ''' to 2 places; 12.5 gives 1.25 + 0.6 = 1.85. It returns 0 after showing the error if the parse
    ''' or option read fails.
    ''' </summary>
    Private Function CalcSunk() As Single
        Try
            Return CSng(Math.Round(txtLength.ToSingle * CSng(api.GetPnWOpt("poles", "sinka", ".1")) _
                + CSng(api.GetPnWOpt("poles", "sinkb", ".6")), 2))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return 0
        End Try
    End Function

    Private Sub ClearResults()
        Try
            HtmlPanel1.Text = ""
            TipResult = ""

            ' Wipes Panel1 by painting it with its own background colour.
            Using g As Graphics = Panel1.CreateGraphics()
                g.Clear(Panel1.BackColor)
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Clear results")
        End Try
    End Sub

    ''' <summary>
    ''' With a file name given it saves without a dialog and does not add the file to the MRU list.
    ''' Otherwise a cancelled dialog ends the save.
    ''' </summary>
    Private Sub SavetoXML(Optional ByVal aFilename As String = "")
        Try
            Dim FileName As String
            If aFilename <> "" Then
                FileName = aFilename
            Else
                Dim res As DialogResult
                With SaveFileDialog1
                    .Filter = "PnW file (*.pnwx)|*pnwx"
                    .FileName = txtID.Text
                    .DefaultExt = "pnwx"
                    .OverwritePrompt = True
                    res = .ShowDialog
                    If res <> System.Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    Else
                        FileName = .FileName
                    End If
                End With
            End If
            If FileName <> "" Then
                Dim sT As New MemoryStream
                sT = SavetoStream()
                ' SavetoStream returns Nothing after an error, which stops the save before the MRU
                ' update and AcceptChanges.
                If sT Is Nothing Then Exit Sub
                Dim sw As New StreamWriter(FileName)
                ' xmldoc.Save leaves the stream at its end, so it is rewound before it is read
                ' back as text.
                sT.Position = 0
                Dim sr As New StreamReader(sT)
                Dim s As String = sr.ReadToEnd()
                sw.Write(s)
                sw.Close()

            End If
            If aFilename = "" Then m_MruList.Add(FileName)

            ' Accepting changes after the write marks the saved rows unchanged and drops deleted
            ' rows from dt_Tip.
            dt_Tip.AcceptChanges()

        Catch ex As Exception
            MsgBox("Error in Save" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Save")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole project as one tipload_project element. General fields are stored as
    ''' attributes, followed by a ccts element of circuit rows, one cct_&lt;id&gt; CDATA element per
    ''' TipXML entry and an optional poletype element. It returns a MemoryStream positioned at its
    ''' end, or Nothing after showing an error.
    ''' </summary>
    Public Function SavetoStream() As MemoryStream

        Dim xmldoc As New XmlDocument()
        Try

            ' ------ General section --------

            Dim mainNode As XmlElement = xmldoc.CreateElement("tipload_project")
            mainNode.SetAttribute("saved", CStr(Now))
            ' An empty title triggers an InputBox, and the answer is also written back into txtID.
            If txtID.Text = "" Then
                Dim Pname As String = InputBox("Enter a Title for this project", "Title")
                txtID.Text = Pname
            End If
            SaveElem(mainNode, "title", txtID.Text)
            SaveElem(mainNode, "flex", txtFlex.Text)
            SaveElem(mainNode, "ht", txtHt.Text)
            SaveElem(mainNode, "length", txtLength.Text)
            SaveElem(mainNode, "sink", txtSunk.Text)
            SaveElem(mainNode, "diam", txtAveDiam.Text)
            SaveElem(mainNode, "poletype", cmbPoles.Text)
            SaveElem(mainNode, "orient", txtOrient.Text)
            SaveElem(mainNode, "comment", txtComment.Text)

            SaveElem(mainNode, "stay1_dir", txtStDir.Text)
            SaveElem(mainNode, "stay1_angle", txtStGnd.Text)
            SaveElem(mainNode, "stay1_att_ht", txtStHt.Text)
            SaveElem(mainNode, "stay1_checked", CStr(chkStay.Checked))
            SaveElem(mainNode, "stay1_wire", cmbStay1.Text)

            SaveElem(mainNode, "stay2_dir", txtStDir2.Text)
            SaveElem(mainNode, "stay2_angle", txtStGnd2.Text)
            SaveElem(mainNode, "stay2_att_ht", txtStHt2.Text)
            SaveElem(mainNode, "stay2_checked", CStr(chkSt2.Checked))
            SaveElem(mainNode, "stay2_wire", cmbStay2.Text)

            SaveElem(mainNode, "plant_checked", CStr(chkPlant.Checked))
            SaveElem(mainNode, "plant1", cmbPlant.Text)
            SaveElem(mainNode, "plant_attht", txtPlantAtt.Text)
            SaveElem(mainNode, "plant_dir", txtPlantDir.Text)
            SaveElem(mainNode, "plant_fixedload", txtFixedLoad.Text)
            SaveElem(mainNode, "plant_checked2", CStr(chkPlant2.Checked))
            SaveElem(mainNode, "plant2", cmbPlant2.Text)
            SaveElem(mainNode, "plant_attht2", txtPlantAttHt2.Text)
            SaveElem(mainNode, "plant_dir2", txtPlantDir2.Text)

            SaveElem(mainNode, "version", CStr(clsBririRex.CommonInfo("version_full")))

            SaveElem(mainNode, "soiltype", cmbSoil.Text)
            SaveElem(mainNode, "footdiam", txtFooting.Text)
            SaveElem(mainNode, "footfactor", txtFootingFactor.Text)

            Dim ccts As XmlElement = xmldoc.CreateElement("ccts")
            Debug.Print("{0} rows in dt_dtip", dt_Tip.Rows.Count)
            For Each dr As DataRow In dt_Tip.Rows
                ' Deleted circuit rows and rows with an empty angle are left out of the file.
                If dr.RowState <> DataRowState.Deleted AndAlso dr.Item("angle").ToString <> "" Then
                    ' RowState is tested first because reading a field of a deleted row throws;
                    ' AndAlso skips that read.
                    ccts.AppendChild(InsertDRintoXML(dr, dt_Tip, xmldoc, "cct"))
                End If
            Next

            mainNode.AppendChild(ccts)

            Dim cdata As XmlCDataSection
            Dim strVal As String
            Dim i As Short
            Dim e As XmlElement
            ' TipXML is indexed from 1, and each entry's file contents go unescaped into a CDATA
            ' section.
            For i = 1 To TipXML.Count
                ccts = xmldoc.CreateElement("cct_" & TipXML(i).id.ToString)
                strVal = TipXML(i).filecontents.ToString
                cdata = xmldoc.CreateCDataSection(strVal)
                ccts.AppendChild(cdata)
                mainNode.AppendChild(ccts)
            Next

            ' SavePoleTypeData fills a copy of this empty element; Nothing (an empty or
            ' user-defined pole) leaves the element out.
            e = xmldoc.CreateElement("poletype")
            e = SavePoleTypeData(e, xmldoc)
            If Not IsNothing(e) Then
                mainNode.AppendChild(e)
            End If
            xmldoc.AppendChild(mainNode)

            Dim sT As New MemoryStream()
            xmldoc.Save(sT)

            Return sT
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Writes one child element per column, in column order. Names have spaces turned into
    ''' underscores and % removed, so "span length" becomes span_length. Values are joined with ""
    ''' so DBNull cells come out as empty text.
    ''' </summary>
    Private Function InsertDRintoXML(ByVal dr As DataRow, ByVal tbl As DataTable,
                                     ByVal doc As XmlDocument, ByVal lbl As String) As XmlElement
        ' insert datarow with datatable of schema of the same as the dattable into an XML document
        Dim colName As String
        Dim ccts As XmlElement = doc.CreateElement(lbl)
        Dim i As Short
        Dim e As XmlElement

        Try
            For i = 0 To tbl.Columns.Count - 1
                colName = tbl.Columns.Item(i).ColumnName
                colName = colName.Replace(" ", "_")
                colName = colName.Replace("%", "")
                e = doc.CreateElement(colName)
                e.InnerText = dr.Item(i) & ""
                ccts.AppendChild(e)
            Next
            Return ccts
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function



    ''' <summary>
    ''' Works on a clone of topElem and nests the Poles_Table row inside it, producing poletype
    ''' inside poletype. A pole code with no matching row makes drs(0) throw, which is reported and
    ''' yields Nothing.
    ''' </summary>
    Private Function SavePoleTypeData(ByVal topElem As XmlElement, ByVal doc As XmlDocument) As XmlElement


        Dim p As XmlElement
        Dim p1 As XmlElement = CType(topElem.Clone, System.Xml.XmlElement)

        Try
            If cmbPoles.Text <> "" AndAlso cmbPoles.Text <> "User Defined" Then
                Dim drs() As DataRow = clsBririRex.Poles_Table.Select("code='" & cmbPoles.Text.Replace("'", "''") & "'")
                p = InsertDRintoXML(drs(0), clsBririRex.Poles_Table, doc, "poletype")
                p1.AppendChild(p)
            Else
                Return Nothing
            End If
            Return CType(p1, XmlElement)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Each general field becomes an attribute of root rather than a child element.
    ''' </summary>
    Private Sub SaveElem(root As XmlElement, key As String, value As String)
        Dim s As String = ""
        If value.Length > 0 Then s = value Else s = "0"
        root.SetAttribute(key, value)
    End Sub

    Private Sub dgCcts_Leave(sender As Object, e As EventArgs) Handles dgCcts.Leave
        Debug.Print("left grid")
    End Sub

    ''' <summary>
    ''' A file chosen from the MRU list is reopened through OpenTiploadFile.
    ''' </summary>
    Private Sub m_MruList_OpenFile(ByVal file_name As String) Handles m_MruList.OpenFile
        OpenTiploadFile(file_name, False)
    End Sub



End Class
