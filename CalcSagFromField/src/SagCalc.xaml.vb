' Computes a span's mid-span sag from field measurements in one of two ways: from pole attachment
' heights plus a height measured at a known distance into the span, or from a wave count and a
' timed interval. Both calculations store the rounded result in Res and show it in a label.
' Printing is blocked in trial mode. Otherwise it builds a MigraDoc document holding a title, a
' footer and a screenshot of this window, renders it to a temporary PDF and opens it.
Imports System.IO
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.Rendering

Public Class SagCalc
    ''' <summary>
    ''' Holds the sag from whichever calculation ran last, rounded to two decimals.
    ''' </summary>
    Private _Res As Single

    Public Property Res() As Single
        Set(ByVal value As Single)
            _Res = value
        End Set
        Get
            Return _Res
        End Get
    End Property

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCalc2_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try

            If txtNumWaves.ValidSingle AndAlso txtTime.ValidSingle Then
                ' The sag grows with the square of the time per wave. For example, a time of 10
                ' and 2 waves gives (10/2)^2 = 25, and 25 × 0.3064578125 rounds to 7.66.
                Res = Math.Round(0.3064578125 * (txtTime.ToSingle / txtNumWaves.ToSingle) ^ 2, 2)
                lblRes2.Content = "Mid-span sag: " & Res.ToString
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As Windows.RoutedEventArgs)

        ' Checked before the Try, so in trial mode the message appears and no document is built.
        If Not PnWModel.GlobalProperties.Trialmode Then
            Try

                Printout()

            Catch ex As Exception

            End Try

        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If

    End Sub

    Private Sub btnCalc_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CalculateSag()
    End Sub

    Private Sub CalculateSag()
        Try

            If ValidVals() Then

                ' Uses And rather than AndAlso, so all three fields are converted even when an
                ' earlier test fails. Requiring a positive span length also keeps the gradient
                ' division below from dividing by zero.
                If txtDistFromPole1.ToSingle > 0 And txtInSpan.ToSingle > 0 And SpanLength.ToSingle > 0 Then

                    ' Grad is the slope of the straight line between the two attachments, so
                    ' Pole1Att + distance × Grad is that line's height at the measuring point.
                    Dim Grad As Single = (txtPole2Att.ToSingle - txtPole1Att.ToSingle) / SpanLength.ToSingle
                    Dim x As Single = ((txtDistFromPole1.ToSingle / SpanLength.ToSingle) - 0.5) ^ 2
                    ' The measured height is compared with the chord, and the difference is
                    ' divided by (4x − 1), which is −1 at mid-span. Example: both attachments 10,
                    ' span 100, distance 50, in-span 8, offset 0 gives Grad 0, x 0 and sag (8 −
                    ' 10) / (−1) = 2.
                    Res = Math.Round((txtInSpan.ToSingle + txtOffset.ToSingle - txtPole1Att.ToSingle - (txtDistFromPole1.ToSingle * Grad)) / (x * 4 - 1), 2)

                    ' A negative sag means the entered heights do not fit the model. The label is
                    ' cleared so an earlier result is not left showing.
                    If Res < 0 Then
                        MsgBox("The values you have entered produce a negative value for the Sag." + vbCrLf + "Review values and try again.", MsgBoxStyle.Information, "Calculate")
                        lblRes1.Text = ""
                    Else
                        lblRes1.Text = "Mid-span sag: " & Res.ToString
                    End If


                Else
                    MsgBox("Invalid entries, please check.", MsgBoxStyle.Information, "Calculate sag")
                End If

            Else
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Sag calc")
        End Try
    End Sub

    Private Function ValidVals() As Boolean
        Try

            Return True

        Catch ex As Exception
        End Try
    End Function

    Public Sub Printout()
        Try

            Dim doc As New Document
            ' Adding ".pdf" lets Process.Start open the file with the PDF handler associated in
            ' the shell.
            Dim fileName As String = System.IO.Path.GetTempFileName & ".pdf"
            With doc.Info
                .Author = "SylaVia"
                .Title = "Sag calculations"
            End With

            'Create styles
            Dim m As New PnWModel.clsMisc
            ' Styles are defined before content is added, so the "Title" style used in AddContent
            ' already exists.
            m.DefineStyles(doc)

            Dim sec As Section = doc.AddSection

            'Define properties
            sec.PageSetup.PageFormat = PageFormat.A4
            sec.PageSetup.LeftMargin = MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2) '20mm
            sec.PageSetup.RightMargin = "1cm" '10mm
            AddContent(sec)

            'Create printer
            Dim Printer As New PdfDocumentRenderer(True)

            'add doc to printer
            Printer.Document = doc
            Printer.RenderDocument()
            Printer.PdfDocument.Save(fileName)

            'Display the file
            Process.Start(fileName)

        Catch ex As Exception
            ' The caption names the assembly and method, so the message shows where the failure
            ' happened.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub AddContent(ByVal asec As Section)
        Dim PageText, HeadingText, s, Ver As String
        Try

            'Heading
            PageText = "" 'Now a footer paragraph

            With asec

                HeadingText = "Sag calculation from field measurements"
                .AddParagraph(HeadingText, "Title")

                'Version
                Ver = PnWModel.clspnwmodel.CommonInfo("version").tostring

                Dim p1, p2 As Paragraph
                p1 = New Paragraph
                ' The two tabs separate the timestamp from the version and serial text on the same
                ' footer line.
                p1.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                p1.AddTab()
                p1.AddTab()
                p1.AddText("Report by Poles 'n' Wires " & "v" & Ver & " #" & PnWModel.clsGlobalProperties.LicenceFileValues("serial"))
                .Footers.Primary.Add(p1)

                'Add image of form
                Dim objScr As New PnWModel.clsScreenUtilities
                ' Embeds a capture of this window, so the report shows the entered values and the
                ' result as they appear on screen.
                .AddImage(objScr.CaptureScreenObject(Me, 0.9F))

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; content")
        End Try
    End Sub


End Class
