' Lets the user choose which span details to include, remembers each choice in the options INI
' file, and returns the chosen headings in ReturnValue. The dialog lists the labels from thelist,
' and ProcessDetails maps each checked position to the heading at the same index in cctHeads. Load
' restores the saved choices, and the button click builds ReturnValue and then closes the dialog.
Option Compare Text

Imports PnWModel

Public Class frmSpanDetails
    ''' <summary>
    ''' Stays Nothing unless Button1 is used. Otherwise it holds the checked headings plus "don't
    ''' show" when that box is ticked.
    ''' </summary>
    Public ReturnValue As List(Of String) = Nothing

    ''' <summary>
    ''' Parallel to thelist by index. For example, the display label "Span length" returns "Span".
    ''' </summary>
    Private cctHeads As String() = {"Circuit ID", "Conductor", "Sag", "Span", "Temperature", "MES/RS", "Tension", "Pole details", "Actual No Wind Tens", "Profile image", "Full tipload reports"}
    Private thelist As String() = {"Circuit ID", "Conductor", "Sag", "Span length", "Actual temperature", "MES/RS", "Standard tension", "Pole details", "Actual no wind tension", "Profile image", "Full tipload reports"}

    Private Sub frmSpanDetails_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub


    Private Sub ProcessDetails()
        Try
            ReturnValue = New List(Of String)
            Dim include As String
            For i As Short = 0 To CLB1.Items.Count - 1
                include = CLB1.GetItemCheckState(i).ToString
                ' Option Compare Text makes this comparison case-insensitive, so
                ' CheckState.Checked's text "Checked" matches.
                If include = "checked" Then    ' if item is checked...
                    ReturnValue.Add(cctHeads(i))
                End If
            Next
            If chkDontshow.Checked Then
                ReturnValue.Add("don't show")
            End If

            'save user choice to the options file
            Dim myini As New iniReader.Inireader(CType(clspnwmodel.CommonInfo, Dictionary(Of String, Object)).Item("optionsinipath"))
            Dim str As String
            For i As Integer = 0 To CLB1.Items.Count - 1
                str = CLB1.Items(i)
                ' Each state is saved under "printdetails", keyed by the label the user sees.
                myini.Write("printdetails", str, CLB1.GetItemCheckState(i).ToString)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try

    End Sub

    Private Sub frmSpanDetails_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.Icon = ApiModel.FormIcon
            Dim str As String
            For Each str In thelist
                CLB1.Items.Add(str)
            Next

            'use the options file for items
            Dim myini As New iniReader.Inireader(CType(clspnwmodel.CommonInfo, Dictionary(Of String, Object)).Item("optionsinipath"))
            For i As Integer = 0 To CLB1.Items.Count - 1
                ' Items with no saved entry default to "checked", so a first run starts with every
                ' item ticked.
                str = myini.ReadString("printdetails", CLB1.Items(i), "checked")
                If str = "checked" Then
                    CLB1.SetItemChecked(i, True)
                Else
                    CLB1.SetItemCheckState(i, CheckState.Unchecked)
                End If
            Next

            If UsingStressStrainModule Then
                ' Only the last item is removed, so the remaining positions still line up with
                ' cctHeads in ProcessDetails. Its saved INI entry is left untouched.
                CLB1.Items.Remove("Full tipload reports")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ProcessDetails()
        Me.Close()
    End Sub
End Class
