' Code behind for the licence activation window, which offers three paths. The trial button sets
' the trial flags and closes the window. Browse copies a chosen .dat file into the fixed data
' directory as licence.dat, then can start pnw.net.exe from the application directory. Send passes
' the email, ID and company boxes to ProcessSend and then closes. The caller reads RunInTrial once
' the modal window has closed.
Option Compare Text

Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports System.IO

Imports SendEmailViaSMTP
Imports LicenceTypes

Class Activation
    ''' <summary>
    ''' Stays False unless the trial button ran, so closing the window any other way reports no
    ''' trial.
    ''' </summary>
    Public RunInTrial As Boolean = False
    Const DataDirectoryPath = "C:\ProgramData\SylaVia\PolesnWires"
    Private Sub btnTrialMode_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            PNWCommon.modVarious.TrialMode = True
            RunInTrial = True
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub btnBr_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            Dim LicFile As String
            Dim opf As New OpenFileDialog

            With opf
                .Filter = "Licence file (*.dat)|*.dat"
                .FileName = ""
                .CheckFileExists = True

                .ShowDialog()

                ' Option Compare Text makes this test case-insensitive; an empty name means the
                ' dialog was cancelled.
                If .FileName <> "" Then

                    LicFile = .FileName

                    ' Overwrite is True, so an existing licence.dat is replaced; a missing
                    ' directory makes Copy throw, which the Catch reports.
                    File.Copy(LicFile, DataDirectoryPath & "\" & "licence.dat", True)

                    Dim m As MsgBoxResult = MsgBox("Licence file has been saved. Click OK to restart Poles 'n' Wires" & vbNewLine &
                        "now or Cancel to restart later.", MsgBoxStyle.OkCancel, "Licencing")

                    If m = MsgBoxResult.Ok Then

                        Process.Start(My.Application.Info.DirectoryPath & "\pnw.net.exe")

                        Me.Close()
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub


    Private Sub btnSend_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        ProcessSend(Me.txtEmail.Text, Me.txtID.Text, Me.txtCompany.Text)

        ' Closes whether or not sending worked, because ProcessSend reports failures itself.
        Me.Close()

    End Sub

End Class
