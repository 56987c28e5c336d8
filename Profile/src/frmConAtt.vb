' Shows the attachment points of every included construction in the section Strsect, one grid
' column per construction, and lets the user reorder them by dragging cells within a column. Load
' is the only place that reads Strsect, so it is set before the form is shown. MouseDown records
' the source cell and starts the drag, and DragDrop swaps that cell with the target row. Save
' parses the column headers and cell texts back into the semicolon lists of the matching dt_constr
' rows.
Option Compare Text

Public Class frmConAtt

    Public Strsect As String
    ''' <summary>
    ''' Row, column and value of the drag source cell, set in MouseDown and read in DragDrop.
    ''' </summary>
    Dim CR As Integer
    Dim CC As Integer
    Dim CV As Object

    Private pt0 As New Point

    ''' <summary>
    ''' Save splits cell text on this separator, so the text written at Load must use the same one.
    ''' </summary>
    Const Sep = "   " ' Orignal string saved in grid is 3 spaces

    Dim intro1 As String = "This grid shows all poles and constructions in this segment. You can reorder attachment points within each construction by dragging an item up or down. When completed click Save." & vbCrLf & vbCrLf & "For each attachment point, dimensions are shown relative to the king bolt as X (horizontal) and Y (vertical) lengths."
    Private Sub frmConAtt_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Me.Icon = modProfile.ApiModel.FormIcon()
            Label1.Text = intro1
            With Me.DataGridView1
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeRows = False
                .ReadOnly = True
                .AllowDrop = True
                .RowHeadersVisible = False

            End With


            Dim attpts_ As DataRow()
            Dim constr As String
            Dim order1st16chars As String
            Dim co As Short
            Dim attr() As DataRow
            Dim attrows() As String
            Dim attoutreach() As String
            Dim attorder() As String
            Dim linereader As Short
            Dim newcol As DataGridViewTextBoxColumn

            ' Quotes are doubled for the filter literal, and rows are sorted by chain so the
            ' columns run left to right in chain order.
            attpts_ = modProfile.dt_seg_attpt.Select("strsection='" & Replace(Strsect, "'", "''") & "' and include", "chain")

            For Each attpt In attpts_

                constr = attpt("constr")
                constr = constr.Substring(0, constr.LastIndexOf("(")).Trim


                order1st16chars = attpt("constr")
                ' The text after the last "(" with ")" removed is the dt_constr unique key, so
                ' "ABC (12)" gives 12; text with no "(" makes the Substring above throw.
                order1st16chars = order1st16chars.Substring(order1st16chars.LastIndexOf("(") + 1)
                order1st16chars = order1st16chars.Replace(")", "")
                attr = modProfile.dt_constr.Select("unique=" & order1st16chars)


                ' These are parallel semicolon lists with one entry per attachment point, matched
                ' by index.
                attrows = attr(0)("attachht").ToString.Split(";")
                attoutreach = attr(0)("attachoutreach").ToString.Split(";")

                ' With no stored order the default is 1..n, so three outreach entries give "1",
                ' "2", "3".
                If IsDBNull(attr(0)("attachorder")) Then
                    ReDim attorder(attoutreach.Length - 1)
                    co = attoutreach.Length
                    For linereader = 1 To co
                        attorder(linereader - 1) = linereader.ToString
                    Next
                Else
                    attorder = attr(0)("attachorder").split(";")
                End If

                ' Add new column

                newcol = New DataGridViewTextBoxColumn

                With newcol
                    .Width = 100
                    .Name = attpt("id")
                    .HeaderText = CStr(attpt.Item("id") & ": " & attpt.Item("constr"))
                End With

                Me.DataGridView1.Columns.Add(newcol)


                ' Rows already present exclude the new-row placeholder, so the grid grows to the
                ' longest construction and shorter ones leave empty cells.
                Dim have As Integer = Me.DataGridView1.RowCount - If(Me.DataGridView1.AllowUserToAddRows, 1, 0)
                If have < attrows.Length Then ' this supports more than one attachment on the same construction
                    Me.DataGridView1.Rows.Add(attrows.Length - have)
                    Me.DataGridView1.AllowUserToAddRows = False
                End If

                Dim colid = CShort(Me.DataGridView1.Columns.Count - 1)
                For linereader = 0 To CShort(attrows.Length - 1)

                    ' Order 2, outreach 0.5 and height 1.2 become "2:   0.5   1.2".
                    Me.DataGridView1.Item(colid, linereader).Value = CStr(attorder(linereader) & ":" & Sep & attoutreach(linereader).ToString & Sep & attrows(linereader).ToString)

                Next

            Next

        Catch ex As Exception
            ' A failure stops building partway; columns already added stay.
            MsgBox(ex.Message, MsgBoxStyle.Information, "ConAtt load")

        End Try

    End Sub

    Private Sub datagridview1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragDrop
        Try
            ' Drop coordinates arrive in screen space and must be converted before the hit test.
            Dim pt As Point = DataGridView1.PointToClient(New Point(e.X, e.Y))
            Dim htt As DataGridView.HitTestInfo = DataGridView1.HitTest(pt.X, pt.Y)

            'This sets the targets value to the draged from value
            DataGridView1(CC, CR).Value = DataGridView1(CC, htt.RowIndex).Value
            'This sets the draged from value to teh drop value

            DataGridView1(CC, htt.RowIndex).Value = CV
        Catch ex As Exception
            ' A drop outside any row gives RowIndex -1, so the swap throws and ends here.
            MsgBox(ex.Message, MsgBoxStyle.Information, "dragdrop")

        End Try

    End Sub

    Private Sub datagridview1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragOver

        ' Without a permitted effect the grid would not raise DragDrop.
        e.Effect = DragDropEffects.Move

    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown

        Dim htt As DataGridView.HitTestInfo = DataGridView1.HitTest(e.X, e.Y)
        CR = htt.RowIndex

        ' Headers and empty space give an index of -1, so no drag starts.
        If CR < 0 Then Exit Sub

        CC = htt.ColumnIndex

        If CC < 0 Then Exit Sub

        CV = DataGridView1(CC, CR).Value

        If CV Is Nothing Then Exit Sub

        DataGridView1.DoDragDrop(CV, DragDropEffects.Move)

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            Dim c As Short
            Dim r As Short
            Dim h As String
            Dim o As String
            Dim a As String
            Dim v As String
            Dim aHo() As String
            Dim header As String
            Dim on1 As String
            Dim cons As String
            Dim drcon() As DataRow

            'Go thorugh each construction of this strsect (up to attachment points
            For c = 0 To Me.DataGridView1.Columns.Count - 1
                h = ""
                o = ""
                a = ""
                header = Me.DataGridView1.Columns(c).HeaderText
                ' The header is "id: constr", so the second part is the full construction text,
                ' including its "(unique)" suffix.
                aHo = header.Split(":")
                on1 = aHo(0).Trim
                cons = aHo(1).Trim

                For r = 0 To DataGridView1.Rows.Count - 1
                    v = DataGridView1.Item(c, r).Value
                    ' A construction with fewer points than the grid has rows leaves empty cells.
                    If String.IsNullOrEmpty(v) Then Continue For
                    ' The parts are order with its colon, outreach and height, so h collects
                    ' outreach and o collects height.
                    aHo = Split(v, Sep)

                    'it is possible that this attachment point is not in order1
                    h = h & ";" & aHo(1)
                    o = o & ";" & aHo(2)
                    a = a & ";" & aHo(0).Replace(":", "")
                Next

                ' Each list starts with a leading ";" that is removed here; a column with only
                ' empty cells leaves "", so Substring throws.
                h = h.Substring(1)
                o = o.Substring(1)
                a = a.Substring(1)

                ' The construction is matched on descr and only the first match is edited, with
                ' attachht getting heights and attachoutreach getting outreaches.
                drcon = modProfile.dt_constr.Select("descr='" & Replace(cons, "'", "''") & "'")
                drcon(0).BeginEdit()
                drcon(0)("attachht") = o
                drcon(0)("attachoutreach") = h
                drcon(0)("attachorder") = a
                drcon(0).EndEdit()

            Next

        Catch ex As Exception
            ' Columns written before a failure keep their new values.
            MsgBox(ex.Message, MsgBoxStyle.Information, "Save")

        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Save does not close the form itself, so this is the way out.
        Me.Close()
    End Sub


End Class
