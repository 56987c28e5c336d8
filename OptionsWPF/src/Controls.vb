' Builds the WPF options screen from a parsed data description: Section makes one tab with a
' flow-document table, Subsection adds a heading and one row per option, and the option functions
' choose a control by the option's "type". Each row's starting value comes from GetPnWOpt, using
' the option's ini section and id. Editable controls write user changes into the shared SaveData
' dictionary, keyed by ini file, section and id, and always call FixSaveData first so the nested
' levels exist. Controls found in LockedControls are built disabled. Option Compare Text makes the
' string comparisons below, such as type names and stored values, case-insensitive.
Option Compare Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports PNWCommon.FlowStructures
Imports PnWModel.clspnwmodel
Module Controls
#Region "Convert from datafile"
    ''' <summary>
    ''' Expects data to provide "title" and "subsections". If anything throws, the error is shown in
    ''' a message box and the function returns Nothing, so the caller gets no tab.
    ''' </summary>
    Function Section(data) As TabItem
        Try
            Dim tab As New TabItem With {.Header = data("title")}
            Dim g As New Grid
            ' The first row keeps the default star height and fills the space left over. The
            ' second row is Auto, so it is only as tall as the button bar placed after the viewer.
            g.RowDefinitions.Add(New RowDefinition())
            g.RowDefinitions.Add(New RowDefinition())
            g.RowDefinitions(g.RowDefinitions.Count - 1).Height = GridLength.Auto
            tab.Content = g
            Dim docViewer As New FlowDocumentScrollViewer()
            g.Children.Add(docViewer)
            Dim FlowDoc As New FlowDocument()
            docViewer.Document = FlowDoc

            ' All subsections share this one table. Each option row built below has two cells: a
            ' description and an input.
            Dim t = New PNWCommon.FlowStructures.Table(2)
            FlowDoc.Blocks.Add(t)


            For Each subsect In data("subsections")
                Subsection(subsect, t)
            Next

            Dim spb As New StackPanel
            spb.Orientation = Orientation.Horizontal
            spb.HorizontalAlignment = HorizontalAlignment.Right
            g.Children.Add(spb)
            Grid.SetRow(spb, 2)

            'bottom buttons
            Dim bprint As New Button With {.Content = "Print"}
            AddHandler bprint.Click, Sub()
                                         Dim v = Report(False, Nothing)
                                         v.Save(True)
                                     End Sub
            spb.Children.Add(bprint)

            Dim b2 As New Button With {.Content = "Save current options"}
            AddHandler b2.Click, Sub()
                                     Save(True, False)
                                 End Sub
            spb.Children.Add(b2)

            Dim exportbutton As New Button With {.Content = "Export options"}
            AddHandler exportbutton.Click, Sub()
                                               SaveAs("")
                                           End Sub
            spb.Children.Add(exportbutton)

            Return tab
        Catch ex As Exception
            ' The message title joins the assembly name and the current method name, so the box
            ' shows where the failure happened.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Each option entry needs "ini" (index 0 is the file key, index 1 the section), "id" and
    ''' "type". An exception shows a message and stops the loop, so the rows already added stay and
    ''' the rest of the subsection is skipped.
    ''' </summary>
    Sub Subsection(data As Object, t As PNWCommon.FlowStructures.Table)
        Try
            ' AndAlso keeps data("title") from being read when the key is missing. An empty title
            ' adds no heading.
            If data.containskey("title") AndAlso Not data("title") = "" Then
                t.AddHeading(data("title"))
            End If

            For Each val As Object In data("options")
                Dim w As String
                ' Only the section (ini index 1) and id are passed here. The file key at index 0
                ' is used only for SaveData.
                w = PnWModel.clspnwmodel.GetPnWOpt(val("ini")(1), val("id"))
                ' Any type not matched below falls through to an editable text box.
                If val("type") = "checkbox" Then
                    t.Add(CheckOption(val, w))

                ElseIf val("type") = "radio" Then
                    t.Add(RadioOption(val, w))

                ElseIf val("type") = "label" Then
                    t.Add(LabelOption(val, w))

                ElseIf val("type") = "button" Then
                    t.Add(Cmd1Option(val, w))

                ElseIf val("type") = "textlocked" Then
                    t.Add(TextOptionLocked(val, w))
                Else
                    '(textoption)
                    t.Add(TextOption(val, w))
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#Region "Make Controls"
    ''' <summary>
    ''' The lock lookup compares (section, id) tuples by value. The same section and id in two
    ''' different ini files therefore share one lock.
    ''' </summary>
    Function TextOption(data As Object, value As String) As TableRow
        If LockedControls.Contains(New Tuple(Of String, String)(data("ini")(1), data("id"))) Then
            Dim b = MakeAtextbox(data, value, True)
            Return b
        Else
            Dim b = MakeAtextbox(data, value, False)
            Return b
        End If
    End Function
    ''' <summary>
    ''' Always disabled, whatever LockedControls holds.
    ''' </summary>
    Function TextOptionLocked(data As Object, value As String) As TableRow
        Dim b = MakeAtextbox(data, value, True)
        Return b
    End Function
    Private Function MakeAtextbox(data As Object, value As String, Locked As Boolean) As TableRow
        Dim k As String = data("ini")(0)
        Dim sect As String = data("ini")(1)
        Dim tb As New TextBox
        ' The text is set before the handler is attached, so filling in the stored value is not
        ' recorded in SaveData. Only user edits are recorded.
        tb.Text = value
        tb.Style = PNWCommon.StylesDict.Styles("textbox")
        tb.IsEnabled = Not Locked
        ' Writes on every keystroke, so SaveData always holds the box's current text.
        AddHandler tb.TextChanged, Sub()
                                       FixSaveData(k, sect)
                                       SaveData(k)(sect)(data("id")) = tb.Text
                                   End Sub
        ' Swaps the "^2" and "degC" markers for the characters returned by Chr(178) and Chr(176).
        ' For example, "area m^2" becomes "area m" followed by that single character.
        Dim t As Paragraph = P(PNWCommon.FlowStructures.Run(data("description").ToString.Replace("^2", Chr(178)).Replace("degC", Chr(176) & "C"), "default"), "alignright")
        AddHandler t.PreviewMouseLeftButtonUp, Sub()
                                                   MsgBox("click")
                                               End Sub
        Dim tr As New TableRow

        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(t, "tablecell", 1))
        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(P(UIContainer(tb), "default"), "inputcell", 1))

        Return tr
    End Function
    ''' <summary>
    ''' Read-only display. A stored "0" is shown blank, and nothing is written to SaveData.
    ''' </summary>
    Function LabelOption(data As Object, value As String) As TableRow
        Dim tr As New TableRow
        Dim v As String
        If value = "0" Then
            v = ""
        Else
            v = value
        End If
        Dim para As Paragraph = P(PNWCommon.FlowStructures.Run(data("description"), "default"), "alignright")


        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(para, "tablecell", 1))
        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(P(v, "default"), "inputcell", 1))
        Return tr
    End Function
    Function CheckOption(data As Object, value As String) As TableRow
        If LockedControls.Contains(New Tuple(Of String, String)(data("ini")(1), data("id"))) Then
            Dim b = CheckOption(data, value, True)
            Return b
        Else
            Dim b = CheckOption(data, value, False)
            Return b
        End If
    End Function
    Private Function CheckOption(data As Object, value As String, Locked As Boolean) As TableRow
        Dim k As String = data("ini")(0)
        Dim sect As String = data("ini")(1)
        Dim tr As New TableRow
        ' Only a stored "1" checks the box. "0", an empty string or any other value leaves it
        ' unchecked.
        Dim cb As New CheckBox With {.IsChecked = value = "1"}
        cb.IsEnabled = Not Locked
        AddHandler cb.Click, Sub()
                                 FixSaveData(k, sect)
                                 ' GetValueOrDefault maps a Nothing state to False, so only "1" or
                                 ' "0" is ever stored.
                                 SaveData(k)(sect)(data("id")) = If(cb.IsChecked.GetValueOrDefault(), "1", "0")
                             End Sub
        Dim para As Paragraph = P(PNWCommon.FlowStructures.Run(data("description"), "default"), "alignright")
        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(para, "tablecell", 1))
        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(P(UIContainer(cb), "default"), "inputcell", 1))
        Return tr
    End Function
    ''' <summary>
    ''' The stored value is ignored. The row only offers a button that launches SetCols.
    ''' </summary>
    Function Cmd1Option(data As Object, value As String) As TableRow
        If LockedControls.Contains(New Tuple(Of String, String)(data("ini")(1), data("id"))) Then
            Dim b = Cmd1Option(data, value, True)
            Return b
        Else
            Dim b = Cmd1Option(data, value, False)
            Return b
        End If
    End Function
    Private Function Cmd1Option(data As Object, value As String, Locked As Boolean) As TableRow
        Dim tr As New TableRow
        Dim cmd As New Button With {.Content = "Edit colours"}
        cmd.IsEnabled = Not Locked
        AddHandler cmd.Click, Sub()
                                  SetCols()
                              End Sub
        Dim s As Paragraph = P(PNWCommon.FlowStructures.Run(data("description"), "default"), "alignright")
        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(s, "tablecell", 1))
        tr.Cells.Add(PNWCommon.FlowStructures.TableCell(P(UIContainer(cmd), "default"), "inputcell", 1))
        Return tr
    End Function


    ''' <summary>
    ''' If anything throws, the message title ends in ":1" and the function returns Nothing.
    ''' </summary>
    Function RadioOption(data As Object, value As String) As TableRow
        Try
            If LockedControls.Contains(New Tuple(Of String, String)(data("ini")(1), data("id"))) Then
                Dim b = RadioOption(data, value, True)
                Return b
            Else
                Dim b = RadioOption(data, value, False)
                Return b
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & ":1")

        End Try
    End Function
    ''' <summary>
    ''' "options" is either a string, which DynamicOptions expands, or a list of pairs. In each
    ''' pair, ch(0) is the stored value and ch(1) is the label. The list is enumerated several
    ''' times, including later inside handlers, so it must be re-enumerable.
    ''' </summary>
    Private Function RadioOption(data As Object, value As String, Locked As Boolean) As TableRow
        Dim tr As New TableRow
        Dim t As New System.Windows.Documents.Section
        Dim o

        Try
            Dim k As String = data("ini")(0)
            Dim sect As String = data("ini")(1)
            Dim itemsno = 0
            If TypeOf (data("options")) Is String Then
                o = DynamicOptions(data("options"))
            Else
                o = data("options")
            End If
            For Each it In o
                itemsno += 1
            Next
            ' With zero choices, no control is built and the returned row has no cells.
            If itemsno > 0 Then
                ' Four or more choices use a drop-down list; one to three use radio buttons. For
                ' example, 4 choices give a ComboBox, and 3 give three radio buttons.
                If itemsno > 3 Then

                    Dim cb As New ComboBox
                    cb.IsEditable = False

                    cb.IsEnabled = Not Locked
                    For Each ch In o
                        cb.Items.Add(ch(1))
                        ' The stored value is compared as a string with each choice's value to
                        ' pick the label shown at the start.
                        If value = CStr(ch(0)) Then
                            cb.Text = ch(1)
                        End If
                    Next
                    t.Blocks.Add(P(UIContainer(cb), "radiopar"))
                    ' The handler is attached after the starting Text is set, so the starting
                    ' selection does not write to SaveData.
                    AddHandler cb.SelectionChanged, Sub()
                                                      Controls.FixSaveData(k, sect)
                                                      ' The loop below keeps the last choice whose label
                                                      ' equals the selected item.
                                                      Dim val As String = value
                                                      For Each ch In o
                                                          If CStr(cb.SelectedItem) = ch(1) Then
                                                              val = ch(0)
                                                          End If
                                                      Next
                                                      SaveData(k)(sect)(data("id")) = val
                                                  End Sub
                Else
                    For Each ch In o
                        Dim rb As New RadioButton
                        ' Radio labels get the same marker replacement as descriptions. The
                        ' drop-down labels above do not.
                        rb.Content = ch(1).ToString.Replace("^2", Chr(178)).Replace("degC", Chr(176) & "C")
                        rb.IsChecked = value = CStr(ch(0))
                        ' Joining the file key, section and id keeps the groups of different
                        ' options apart. For example, "a.ini", "General" and "Units" give the
                        ' group "a.iniGeneralUnits".
                        rb.GroupName = k + sect + data("id")
                        rb.IsEnabled = Not Locked
                        t.Blocks.Add(P(UIContainer(rb), "radiopar"))
                        ' Each handler captures the ch of its own loop pass, so a click stores
                        ' that button's value.
                        AddHandler rb.Click, Sub()
                                                 Controls.FixSaveData(k, sect)
                                                 SaveData(k)(sect)(data("id")) = ch(0)
                                             End Sub
                    Next
                End If

                Dim para As Paragraph = P(PNWCommon.FlowStructures.Run(data("description").ToString.Replace("^2", Chr(178)).Replace("degC", Chr(176) & "C"), "default"), "alignright")
                AddHandler para.PreviewMouseLeftButtonUp, Sub()
                                                              MsgBox("click")
                                                          End Sub

                tr.Cells.Add(PNWCommon.FlowStructures.TableCell(para, "tablecell", 1))
                tr.Cells.Add(PNWCommon.FlowStructures.TableCell(t, "inputcell", 1))
                Return tr
            End If
            Return tr
        Catch ex As Exception
            ' The message title ends in ":2", and the row built so far is returned, which may have
            ' no cells.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & ":2")
            Return tr
        End Try
    End Function
#End Region

    ''' <summary>
    ''' The handlers index SaveData(k)(sect) directly, so both levels must exist before they assign.
    ''' Levels that already exist are kept, so earlier edits survive repeated calls.
    ''' </summary>
    Sub FixSaveData(inifile As String, section As String)
        If Not SaveData.ContainsKey(inifile) Then
            SaveData(inifile) = New Dictionary(Of String, Dictionary(Of String, String))
        End If
        If Not SaveData(inifile).ContainsKey(section) Then
            SaveData(inifile)(section) = New Dictionary(Of String, String)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Starts the program by its bare file name and does not wait for it to finish. A launch
    ''' failure is only reported in a message box.
    ''' </summary>
    Private Sub SetCols()
        Try
            Process.Start("setdefcolours.exe")
        Catch ex As Exception
            MsgBox("An error has occurred" & vbNewLine & ex.Message, MsgBoxStyle.Information, "Options")

        End Try
    End Sub
End Module
