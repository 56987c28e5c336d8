' Form that appends a run of evenly spaced poles to the profile pole table. On load it fills the
' structure list, limited to the saved working set when that set still has entries; Option Compare
' Text makes that set-name match ignore case. Go checks the required inputs, then the numeric
' boxes, then takes pole dimensions either from the chosen structure or from the typed boxes. It
' adds one row per pole, placed on the ground line at its chainage. The two radio buttons switch
' the manual dimension boxes on and off.
Option Compare Text
Imports CustomControls
Imports ProfileFunctions
Imports Structures
Public Class frmPoleArray
    ''' <summary>
    ''' Set only by Cancel, so a caller can tell a cancel from any other close.
    ''' </summary>
    Public bCancelled As Boolean = False
    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        Try
            ' Count must be positive, and manual mode needs a height while structure mode needs an
            ' entry past index 0, the "Select one..." placeholder.
            If txtNum.ToSingle > 0 And ((Not radType.Checked And txtHt.ToSingle > 0) Or (radType.Checked And cmbType.SelectedIndex > 0)) Then
                If ValidateValues() Then
                    ' CShort rounds to nearest with halves to even, so 3.6 gives 4 poles and 2.5
                    ' gives 2.
                    Dim nums As Short = CShort(txtNum.ToSingle)
                    Dim ch1 As Single = txtCh.ToSingle 'starting chainage
                    Dim sp1 As Single = txtSpac.ToSingle
                    Dim sPref As String
                    If txtPref.Text.Length = 0 Then
                        sPref = "P"
                    Else
                        sPref = txtPref.Text
                    End If
                    Dim startid As Integer     'number to start with
                    Dim struct As String
                    If txtStart.Text.Length = 0 Then
                        'start with the current number of points+1
                        Dim i As Short = CShort(dt_profpoles.Rows.Count)
                        startid = i + 1
                    Else
                        startid = CInt(txtStart.ToSingle) 'start with selected number
                    End If
                    Dim ht, len, sunk As Single
                    Dim aveDiam As Single
                    If radType.Checked Then
                        'type defined
                        Dim atp = GetPoleStructure(cmbType.Text, False).Item1.Value
                        ht = atp.defHeight
                        len = atp.defLength
                        sunk = atp.defSunk1
                        struct = cmbType.Text
                        aveDiam = atp.diamAvLong
                    Else
                        ht = txtHt.ToSingle
                        len = txtLen.ToSingle
                        sunk = txtSunk.ToSingle
                        ' A zero length means the whole pole is above ground: length takes the
                        ' height and nothing is sunk.
                        If len = 0 Then
                            len = ht
                            sunk = 0
                        End If
                        struct = "User Defined"
                        ' Diameter is worked out from the length alone.
                        aveDiam = ApiModel.CalcAveDiam(len, "")
                    End If
                    'add the points
                    Dim row As DataRow
                    ' Pole i sits at start chainage plus (i-1) spacings; start 100, spacing 50, 3
                    ' poles and start ID 6 give P6 at 100, P7 at 150 and P8 at 200.
                    For i As Short = 1 To nums

                        row = dt_profpoles.NewRow
                        row.Item("ID") = sPref & CStr(startid + i - 1)
                        row.Item("Distance") = ch1 + (i - 1) * sp1
                        row.Item("HeightAG") = ht
                        row.Item("Length") = len
                        row.Item("Sunk") = sunk
                        ' Easting and northing are read off the ground line at the pole's
                        ' chainage, so both stay tied to Distance.
                        Dim somenthing = GroundLine.GetENfromChainage(ch1 + (i - 1) * sp1)
                        row.Item("Easting") = somenthing.X
                        row.Item("Northing") = somenthing.Y
                        row.Item("structure") = struct
                        row.Item("stayed") = False
                        row.Item("diam") = aveDiam
                        dt_profpoles.Rows.Add(row)
                    Next
                    MsgBox(nums.ToString & " poles added to profile", MsgBoxStyle.Information, "Insert pole array")

                Else 'failed validation
                    ' Validation has already flagged the bad box, so no message is shown here.
                    Exit Sub
                End If

            Else
                MsgBox("Enter all required data and try again", MsgBoxStyle.Information, "Pole array")
            End If
        Catch ex As Exception
            MsgBox("Error in array" & vbNewLine & ex.Message, MsgBoxStyle.Information, "Pole array")
        End Try

    End Sub
    Private Function ValidateValues() As Boolean
        Try
            ' Only chainage, spacing and count are checked; the loop stops at the first invalid
            ' box and marks just that one.
            Dim oBOxes() As clsxTextBox = {txtCh, txtSpac, txtNum}
            EP1.Clear()
            For Each ctl In oBOxes
                If Not ctl.ValidSingle Then
                    EP1.SetError(ctl, "Invalid value")
                    Return False
                End If
            Next
            Return True 'validated OK
        Catch ex As Exception
            MsgBox("Error in validate" & vbNewLine & ex.Message, MsgBoxStyle.Information, "Pole array")
            Return False
        End Try
    End Function
    Private Sub frmPoleArray_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = ApiModel.FormIcon
            txtPref.Text = "P" 'default prefix
            cmbType.Items.Add("Select one...")
            'only load those for the approved working set
            Dim chosenwkset As String = PnWModel.clspnwmodel.GetPnWOpt("misc", "defworkingset", "")
            If chosenwkset = "" Then
                For Each item In StructuresDB_orig
                    cmbType.Items.Add(item.code)
                Next
            Else
                'are there any? the issue here is that user may have selected a set that used to be available, but has since gone so default to all
                Dim bAnyFromThisSet As Short = 0
                For Each item In StructuresDB_orig
                    If item.setname = chosenwkset Then
                        bAnyFromThisSet += 1
                        Exit For
                    End If
                Next
                If bAnyFromThisSet > 0 Then
                    'make a list just for this set
                    For Each item In StructuresDB_orig
                        If item.setname = chosenwkset Then cmbType.Items.Add(item.code)
                    Next
                Else
                    'load all
                    For Each item In StructuresDB_orig
                        cmbType.Items.Add(item.code)
                    Next
                End If
            End If
            ' Starting on the placeholder means Go turns down structure mode until a real
            ' structure is picked.
            cmbType.SelectedIndex = 0
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        bCancelled = True
        Me.Close()
    End Sub

    Private Sub radType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radType.CheckedChanged
        ' Each handler acts only when its own button becomes checked, so one click on the pair
        ' sets the boxes once.
        If radType.Checked Then
            txtHt.Enabled = False
            txtLen.Enabled = False
            txtSunk.Enabled = False
        End If
    End Sub

    Private Sub radDet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDet.CheckedChanged
        If radDet.Checked Then
            txtHt.Enabled = True
            txtLen.Enabled = True
            txtSunk.Enabled = True
        End If
    End Sub
End Class
