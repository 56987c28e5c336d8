''' <summary>
''' Collects the file name and scales for a DXF export, and hands them on through shared variables
''' in Common_Variables. Button1 offers a DWG filter as well when clsDXF.clsDXF.ConverterIsThere()
''' returns true, then copies the chosen name into txtFilename. Button2 always stores that name. It
''' stores 1000 divided by each scale and closes only when both scales are positive numbers, so an X
''' scale of 500 gives Hs_DXF_ = 2. Load fills the scales from profiler options, with defaults of
''' 1000 and 200, and ignores any error.
''' </summary>
Public Class DXFout

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim filter As String
        If clsDXF.clsDXF.ConverterIsThere() Then
            filter = "DXF File (*.dxf)|*.dxf|DWG File (*.dwg)|*.dwg"
        Else
            filter = "DXF File (*.dxf)|*.dxf"
        End If
        With SaveFileDialog1
            .Filter = filter
            .ShowDialog()
            txtFilename.Text = .FileName
        End With
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Common_Variables.DXFFilename_ = txtFilename.Text
        If txtXscale.ValidSingle() AndAlso txtYscale.ValidSingle() AndAlso txtXscale.ToSingle() > 0 AndAlso txtYscale.ToSingle() > 0 Then
            Common_Variables.Hs_DXF_ = 1000 / txtXscale.ToSingle()
            Common_Variables.Vs_DXF_ = 1000 / txtYscale.ToSingle()
            Me.Close()
        Else
            MsgBox("Enter a valid scale/s", MsgBoxStyle.Information, "Export")
        End If
    End Sub

    Private Sub DXFout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            txtXscale.Text = CStr(PnWModel.clspnwmodel.GetPnWOpt("profiler", "xscale", "1000"))
            txtYscale.Text = CStr(PnWModel.clspnwmodel.GetPnWOpt("profiler", "yscale", "200"))
        Catch ex As Exception

        End Try
    End Sub

End Class
