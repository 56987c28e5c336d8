' Shows four temperature rows, each with a label and temperature read from a JSON settings file
' and a colour swatch that the user can change by double-clicking it. On load, each row's stored
' ARGB colour is read through GetPnWOpt. A stored zero or a missing key falls back to a built-in
' colour. Saving writes each swatch's ARGB back through SetPnWOpt. SetPnWOpt reads, changes and
' rewrites the whole pnw.ini file for each key, so one save does four full rewrites.
Imports System.Web.Script.Serialization
Imports System.IO
Public Class Form1

    ''' <summary>
    ''' Default swatch colours, indexed by row 0 to 3, used when a row's stored colour is 0.
    ''' </summary>
    Dim cols() As System.Drawing.Color = {Color.Red, Color.Green, Color.Blue, Color.Yellow}
    ''' <summary>
    ''' Folder holding pnw.ini, which both option helpers read as JSON despite its extension.
    ''' </summary>
    Dim datapath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires"

    Private Sub dgTemps_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgTemps.CellDoubleClick
        ' Column 2 is the colour column, and a RowIndex of -1 is the header row, so header clicks
        ' are ignored.
        If e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
            Dim ret As DialogResult = Color1.ShowDialog()
            If Not ret = Windows.Forms.DialogResult.Cancel Then
                dgTemps.Rows(e.RowIndex).Cells("colour").Style.BackColor = Color1.Color()
                ' Moving the current cell to the temp column leaves the swatch no longer drawn
                ' with the selection colour.
                dgTemps.CurrentCell = dgTemps("temp", e.RowIndex)
            End If
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' set up temps data table
            With dgTemps
                .Columns.Add("templabel", "Label")
                .Columns.Add("temp", "Temp")
                .Columns.Add("colour", "Colour")
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
                .Columns("templabel").Width = 100
                .Columns("temp").Width = 60
                .Columns("colour").Width = 80
                ' The grid is sized to its columns plus 3, e.g. 100 + 60 + 80 + 3 = 243.
                .Width = .Columns(0).Width + .Columns(1).Width + .Columns(2).Width + 3
                ' An alpha of 50 out of 255 makes the selection a translucent cyan over the cell.
                .DefaultCellStyle.SelectionBackColor = System.Drawing.Color.FromArgb(50, 0, 255, 255)
                .DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
            End With
            ' now load up suplies parameters if possible
            Dim argb As Integer
            Dim row As Short
            Dim col As System.Drawing.Color
            For row = 0 To 3
                ' Keys are 1-based, so row 0 reads condition1 and temp1; the colour cell holds no
                ' value and is shown only through its style.
                dgTemps.Rows.Add(GetPnWOpt("profilerccttemp", "condition" & (row + 1).ToString, ""), GetPnWOpt("profilerccttemp", "temp" & (row + 1).ToString, ""), System.DBNull.Value)
                ' Zero means no colour was saved, so a stored value of 0 also gives the default.
                argb = CInt(GetPnWOpt("profilerccttemp", "colour" & (row + 1).ToString, "0"))
                If argb = 0 Then
                    col = cols(row)
                Else
                    col = System.Drawing.Color.FromArgb(argb)
                End If
                ' The row just added is always the last one.
                dgTemps.Rows(dgTemps.Rows.Count - 1).Cells("colour").Style.BackColor = col
            Next
        Catch ex As Exception
            MsgBox("Erron in Load" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Colours")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Object because it has no As clause. Only a missing section or key yields Def; any
    ''' other failure, such as a missing file, passes to the caller's handler.
    ''' </summary>
    Public Function GetPnWOpt(ByVal sect As String, ByVal key As String, ByVal Def As String)
        Try
            Dim inipath As String = datapath & "\pnw.ini"
            Dim sr As StreamReader = New StreamReader(inipath)
            Dim json As String = sr.ReadToEnd()
            sr.Close()
            Dim js As New JavaScriptSerializer
            Dim finaldata As Object = js.DeserializeObject(json)
            ' Late-bound lookup into the nested dictionaries produced by DeserializeObject.
            GetPnWOpt = finaldata(sect)(key)
        Catch ex As System.Collections.Generic.KeyNotFoundException
            GetPnWOpt = Def
        End Try
    End Function

    Public Function SetPnWOpt(ByVal sect As String, ByVal key As String, ByVal value As String) As Boolean
        Try
            Dim inipath As String = datapath & "\pnw.ini"
            Dim sr As StreamReader = New StreamReader(inipath)
            Dim json As String = sr.ReadToEnd()
            sr.Close()
            Dim js As New JavaScriptSerializer
            Dim data As Object = js.DeserializeObject(json)
            ' A missing section is created so that the key assignment below can succeed.
            If Not data.containskey(sect) Then
                data(sect) = New Dictionary(Of String, String)
            End If
            ' add condition to config
            data(sect)(key) = value
            ' and save
            Dim tosave As Object = js.Serialize(data)
            ' False truncates the file, replacing it with the reserialized data.
            Dim SW As StreamWriter = New StreamWriter(inipath, False)
            SW.Write(tosave)
            SW.Close()
            SetPnWOpt = True
        Catch ex As System.Collections.Generic.KeyNotFoundException

        Catch ex As Exception
            MsgBox("Set PnW Option error" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Poles 'n' Wires")
            ' Other errors show a message and return False, while a KeyNotFoundException returns
            ' False with no message.
            SetPnWOpt = False
        End Try
    End Function


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            For x As Short = 0 To 3
                ' Stops at the first failed save, leaving earlier rows already written and
                ' skipping the confirmation.
                If Not SetPnWOpt("profilerccttemp", "colour" & (x + 1).ToString, dgTemps.Rows(x).Cells("colour").Style.BackColor.ToArgb().ToString) Then Exit Sub
            Next
            MsgBox("Colours saved", MsgBoxStyle.Information, "Profile colours")
        Catch ex As Exception
            MsgBox("Save error" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Poles 'n' Wires")
        End Try
    End Sub
End Class
