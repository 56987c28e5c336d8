''' <summary>
''' Edits a list of attachment points as X/Y pairs in a grid, working on a string of the form
''' "X;X^Y;Y". The caller sets ConstrCode, aString and IsUnlocked before showing the form, then
''' reads ReturnValue after it closes. Load fills the grid from aString, but only when ConstrCode is
''' non-empty. Save rebuilds the same format from the grid and closes, but only when IsUnlocked is
''' set. Cancel returns aString unchanged.
''' </summary>
Public Class frmConstructions
    Public ConstrCode, aString As String
    Const Sep As String = ";"
    Public IsUnlocked As Boolean
    Private mReturn As String
    Public Property ReturnValue As String
        Set(ByVal value As String)
            mReturn = value
        End Set
        Get
            Return mReturn
        End Get
    End Property

    Private api As clsBririRex

    Private Sub frmConstructions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            With dgv1
                .Columns.Add("x", "X coord")
                .Columns.Add("y", "Y coord")
                .AllowUserToAddRows = True

            End With

            lblNum.Text = "Number of attachment points: 0"

            ' ConstrCode must be set: if it is Nothing, Length throws, and the Catch shows the
            ' message before SetFonts runs.
            If ConstrCode.Length > 0 Then

                ' Splitting at "^" gives the X list and the Y list. For example, "1;2^3;4" gives
                ' rows (1,3) and (2,4).
                Dim Strsplit As String() = aString.Split("^")
                Dim xstr, yStr As String
                xstr = Strsplit(0)
                yStr = Strsplit(1)
                If xstr.Length > 0 AndAlso yStr.Length > 0 Then
                    Dim xSplit As String() = xstr.Split(Sep)
                    Dim ySplit As String() = yStr.Split(Sep)
                    Dim count As Int16

                    ' The row count comes from the X list, and Y entries are paired with X entries
                    ' by position.
                    For count = 0 To xSplit.Length - 1
                        dgv1.Rows.Add(xSplit(count), ySplit(count))

                    Next
                    lblNum.Text = "Number of attachment points: " & xSplit.Length.ToString

                Else
                    lblNum.Text = "Number of attachment points: 0"

                End If

                ' The form is shown first so that DrawImage's CreateGraphics paints onto a visible
                ' panel. That painting is not redrawn on a later repaint.
                Me.Show()
                Call DrawImage()
            End If
            SetFonts(Me)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load")
        End Try

    End Sub
    Private Sub SetFonts(ByVal Parental As Object)
        Dim fontsize As Single
        Dim ctrl As Object
        ' Containers are searched recursively. Other controls get the message-box font family at
        ' their own size, and any control without a Font is skipped by the empty Catch.
        For Each ctrl In Parental.Controls
            If TypeOf (ctrl) Is GroupBox Or TypeOf ctrl Is Panel Or TypeOf ctrl Is TabControl Then
                Call SetFonts(ctrl)
            Else
                Try
                    fontsize = ctrl.font.size
                    ctrl.font = New Font(System.Drawing.SystemFonts.MessageBoxFont.FontFamily.Name, fontsize)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The untouched input is returned, so the caller sees no change.
        mReturn = aString
        Me.Close()
    End Sub

    Private Sub DrawImage()
        Try
            Using p1 As New Pen(Brushes.Red, 2), g As Graphics = Panel1.CreateGraphics()
                Dim w As Int16 = Panel1.Width
                With Panel1
                    ' Both coordinates use the width, so the 40-pixel circle is centred at (w/2,
                    ' w/2).
                    g.FillEllipse(Brushes.Azure, CInt(w / 2 - 20), CInt(w / 2 - 20), 40, 40)
                    g.DrawLine(p1, 10, 20, 60, 111)
                End With
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Draw image")
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim r As Int16
        Dim strX, strY As String
        Try
            If IsUnlocked = True Then
                For r = 0 To dgv1.Rows.Count - 1
                    ' Rows with either cell empty are skipped, which includes the grid's blank
                    ' new-row line.
                    If Not IsDBNull(dgv1.Item(0, r).Value) AndAlso Not IsDBNull(dgv1.Item(1, r).Value) Then
                        If IsNothing(dgv1.Item(0, r).Value) = False AndAlso IsNothing(dgv1.Item(1, r).Value) = False Then
                            strX = strX & dgv1.Item(0, r).Value & ";"
                            strY = strY & dgv1.Item(1, r).Value & ";"
                        End If
                    End If
                Next
                ' The trailing separator is removed, so "1;2;" becomes "1;2".
                strX = strX.Substring(0, strX.Length - 1)
                strY = strY.Substring(0, strY.Length - 1)
                mReturn = strX & "^" & strY
                Me.Close()
            Else
                MsgBox("You need to unlock the database for editing first", MsgBoxStyle.Information, "Constructions")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Save")
        End Try
    End Sub
End Class
