Imports PNWCommon.Util

Public Module modSend
''' <summary>
''' Written as Item1.Item2.Item3 on the first line; if left unset it reads 0.0.0.
''' </summary>
Public Property Versioning As (Short, Short, Short)

Friend Sub ProcessSend(ToEmail As String, ID As String, Company As String)
    ' build data
    Dim Data As String = ""
    Try

        Try

            ' build this first up and save
            Dim s1 As String

            Randomize()
            ' Random padding of 200 to 399 characters; Rnd() of 0.5 gives 300.
            s1 = GenerateRandomString(Int(Rnd() * 200 + 200), False)
            ' Code of the drive holding this assembly, e.g. root C:\.
            Dim s2 As String = LicenceTypes.modTypeChecks.GetCodeFromHardDrive(IO.Path.GetPathRoot(Reflection.Assembly.GetExecutingAssembly.Location))

            s1 &= vbNewLine & s2 & vbNewLine & GenerateRandomString(Int(Rnd() * 200 + 200), False)

            ' Only the padded drive code is encrypted; company, ID and email stay plain text.
            s1 = PnWModel.modEncry.Encrypt(s1)

            ' build the message
            Data = "PnW7 rego, " & Join(New String() {Versioning.Item1.ToString(), Versioning.Item2.ToString(), Versioning.Item3.ToString()}, ".") &
                "" & vbNewLine & "Company=" & Company &
                "" & vbNewLine & "ID=" & ID &
                "" & vbNewLine & "Email=" & ToEmail &
                "" & vbNewLine & s1

        Dim Mailer As New SendEmailViaSMTP.clsSMTP

            ' use defaults

            Mailer.IsHTML = False

            Dim goodtrow As Boolean

            ' send
            goodtrow = Mailer.SendMail("register@vendor.example", "support@vendor.example", "PnW7 rego",
Data, "", "")

            ' A false result falls back to the manual text, as an exception does.
            If goodtrow Then
                MsgBox("Activation request has been sent. SylaVia" & vbNewLine &
            "will reply by email soon.", MsgBoxStyle.Information, "Poles 'n' Wires")
            Else
                ManualInfo(Data, Nothing)
            End If

        Catch ex As Exception
            ' Data is still empty if the failure came before the message was built.
            ManualInfo(Data, ex)
        End Try
    Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try


End Sub

Private Sub ManualInfo(st2 As String, ex As Exception)
    Dim st1 As String = Join(New String() {"An error occurred trying to send the activation request.",
        "Copy the text box below into an email", "and send to register@vendor.example"}, vbNewLine)

    Dim frm As New frmText1

    With frm
        Dim s As String = st1 & vbNewLine

        If Not IsNothing(ex) Then s &= ex.Message & vbNewLine

        s &= vbNewLine & st2


        .txt1.Text = s
        .ShowDialog()
    End With
End Sub

''' <summary>
''' The activation window, modal, for a program whose licence check refused: its request names the
''' program's version v. True when its Trial mode button closed it, so the program runs in trial mode.
''' Where the window can't open (no WPF), its message, and False.
''' </summary>
Public Function ShowActivation(v As Version) As Boolean
    Try
        Versioning = (CShort(v.Major), CShort(v.Minor), CShort(v.Revision))
        Return ShowWindow()
    Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Return False
    End Try
End Function

Private Function ShowWindow() As Boolean
    Dim frm As New Activation
    frm.ShowDialog()
    Return frm.RunInTrial
End Function
End Module
