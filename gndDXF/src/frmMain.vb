''' <summary>
''' Collects the settings for placing a DXF file. On load it asks for the file and fills the boxes
''' from the "dxf" section of options.ini; Go stores the values in RelX, RelY, sGndLayer and
''' sPoleLayer, saves them back and closes.
''' </summary>
Friend Class frmMain
    Private optdir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\SylaVia\polesnwires"

    Private inif As New IniReader(optdir + "\options.ini")


    Private Sub cmdGo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGo.Click

        ' X and Y that are not numbers are refused before the writes, so bad input saves no
        ' defaults. CSng reads the current culture's decimal separator.
        If Not IsNumeric(txtX.Text) OrElse Not IsNumeric(txtY.Text) Then
            MsgBox("Please enter numbers for X and Y.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        RelX = CSng(txtX.Text)
        RelY = CSng(txtY.Text)
        ' Layer names are upper-cased before use and before saving, so the next load shows them in
        ' upper case.
        sGndLayer = UCase(txtLayer.Text)
        sPoleLayer = UCase(txtLayer1.Text)

        With inif
            ' The typed text is saved rather than the converted number, so the box shows the same
            ' text next time.
            .Write("dxf", "x", txtX.Text)
            .Write("dxf", "y", txtY.Text)
            .Write("dxf", "Layer", sGndLayer)
            .Write("dxf", "Layer1", sPoleLayer)
        End With

        Me.Close()

    End Sub


    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        With OpenFileDialog1
            .Filter = "DXF file (*.dxf)|*.dxf"
            .FileName = ""
            .CheckFileExists = True
            ' The dialog result is ignored, so a cancel leaves sFile as the empty name set above.
            .ShowDialog()
            sFile = .FileName
        End With

        ' A missing key leaves the box empty.
        txtX.Text = inif.ReadString("dxf", "x", "")
        txtY.Text = inif.ReadString("dxf", "y", "")
        txtLayer.Text = inif.ReadString("dxf", "layer", "")
        txtLayer1.Text = inif.ReadString("dxf", "layer1", "")

    End Sub


    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub
End Class
