''' <summary>
''' Dialog that works out the mid-span sag of a span from a field measurement (see
''' SagFromFieldObject), in the model's units. MidSpanSag is set when OK is clicked.
''' </summary>
Public Class SagFromField
    Inherits Form

    ''' <summary>
    ''' The keys match the field names of SagFromFieldObject. BoxValue and InsertExData look the
    ''' boxes up by these keys.
    ''' </summary>
    Private ReadOnly boxes As New Dictionary(Of String, TextBox)
    ''' <summary>
    ''' Kept as a field so that labelTemp can change the temperature label after the dialog is
    ''' built.
    ''' </summary>
    Private ReadOnly lblTemp As New Label With {.AutoSize = True}
    ''' <summary>
    ''' Stays 0 until a click on OK succeeds, and keeps its earlier value if the model throws.
    ''' </summary>
    Public MidSpanSag As Single

    ''' <summary>The code is the caller's name for the dialog; it is not used.</summary>
    Public Sub New(ByVal sCode As String)
        Text = "Sag from field measurement"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(330, 290)
        ' The unit suffix is fixed once, from the model's Metric flag, when the dialog is built.
        Dim u As String = If(PnWModel.clspnwmodel.Metric, " (m)", " (ft)")
        Dim y As Integer = 10
        Dim t As String = "Temperature" & If(PnWModel.clspnwmodel.Metric, " (°C)", " (°F)")
        ' Each row moves down 30 pixels from y=10, so after the seven rows y is 220 and the
        ' buttons sit at 230, inside the height of 290.
        For Each k In {("LAttHt", "Attachment height, left pole" & u), ("RAttHt", "Attachment height, right pole" & u),
                       ("Span", "Span" & u), ("DistFromLeft", "Distance from left pole" & u),
                       ("MidClearance", "Height measured in span" & u), ("Offset", "Ground offset" & u), ("Temp", t)}
            ' Only the temperature row reuses lblTemp, so labelTemp retitles just that row.
            Dim lbl As Label = If(k.Item1 = "Temp", lblTemp, New Label With {.AutoSize = True})
            lbl.Text = k.Item2
            lbl.Location = New Point(10, y + 3)
            boxes(k.Item1) = New TextBox With {.Location = New Point(220, y), .Width = 100, .Name = "txt" & k.Item1, .Text = "0"}
            Controls.Add(lbl)
            Controls.Add(boxes(k.Item1))
            y += 30
        Next
        ' The OK button carries DialogResult.OK, so the dialog closes with OK once the click is
        ' handled. This includes after the message of a failed calculation.
        Dim btnOK As New Button With {.Text = "OK", .Location = New Point(150, y + 10), .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "Cancel", .Location = New Point(240, y + 10), .DialogResult = DialogResult.Cancel}
        AddHandler btnOK.Click, AddressOf btnOK_Click
        Controls.Add(btnOK)
        Controls.Add(btnCancel)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        Try
            ' The temperature box is not passed to the model. Any box that does not parse as a
            ' number counts as 0.
            MidSpanSag = New PnWModel.clspnwmodel().SagFromMeas(LAttHt, RAttHt, DistFromLeft, MidClearance, Span, Offset)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Sag from field")
        End Try
    End Sub

    ''' <summary>The sag worked out, under the name the sag-tension window (SagTensionModule) reads.</summary>
    Public ReadOnly Property Res As Single
        Get
            Return MidSpanSag
        End Get
    End Property

    ''' <summary>Text of the temperature label; Nothing keeps the default.</summary>
    Public WriteOnly Property labelTemp As String
        Set(value As String)
            If value IsNot Nothing Then lblTemp.Text = value
        End Set
    End Property

    ''' <summary>Fills the boxes from an earlier measurement.</summary>
    Public Sub InsertExData(ByVal fld As SagFromFieldObject)
        ' The Single fields are turned into text in the current culture, the same culture that
        ' BoxValue parses with, so the values read back unchanged. Sag has no box.
        boxes("LAttHt").Text = fld.LAttHt
        boxes("RAttHt").Text = fld.RAttHt
        boxes("Span").Text = fld.Span
        boxes("DistFromLeft").Text = fld.DistFromLeft
        boxes("MidClearance").Text = fld.MidClearance
        boxes("Offset").Text = fld.Offset
        boxes("Temp").Text = fld.Temp
    End Sub

    Private Function BoxValue(ByVal k As String) As Single
        Dim v As Single
        ' The result of TryParse is ignored, so empty text or text that is not a number gives 0.
        Single.TryParse(boxes(k).Text, v)
        Return v
    End Function
    Public ReadOnly Property LAttHt As Single
        Get
            Return BoxValue("LAttHt")
        End Get
    End Property
    Public ReadOnly Property RAttHt As Single
        Get
            Return BoxValue("RAttHt")
        End Get
    End Property
    Public ReadOnly Property Span As Single
        Get
            Return BoxValue("Span")
        End Get
    End Property
    Public ReadOnly Property DistFromLeft As Single
        Get
            Return BoxValue("DistFromLeft")
        End Get
    End Property
    Public ReadOnly Property MidClearance As Single
        Get
            Return BoxValue("MidClearance")
        End Get
    End Property
    Public ReadOnly Property Offset As Single
        Get
            Return BoxValue("Offset")
        End Get
    End Property
    Public ReadOnly Property Temp As Single
        Get
            Return BoxValue("Temp")
        End Get
    End Property
End Class
