''' <summary>
''' Checks that the circuit-colour form loads and saves pnw.ini in the common data folder.
''' ModelSetup.WithDataFolderIni supplies an ini holding condition1 and colour2. The test shows the
''' form, checks its grid, recolours row 0 and clicks Button1. Button1 raises exactly one message
''' titled "Profile colours", which ModalCloser records, and writes the grid back to the ini.
''' </summary>
Public Class SetDefColoursTests
    <Fact>
    Public Sub SaveWritesTheChangedColourToPnwIni()
        Dim ini = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SylaVia", "polesnwires", "pnw.ini")
        ModelSetup.WithDataFolderIni("{""profilerccttemp"":{""condition1"":""Cold"",""temp1"":""5"",""colour2"":""" & Color.Blue.ToArgb & """}}",
            Sub()
                Using f As New SetDefColours.Form1, closer As New ModalCloser
                    f.Show()
                    Dim grid = f.dgTemps
                    Assert.Equal("Cold", grid.Rows(0).Cells("templabel").Value)
                    ' colour2 comes from the ini; the other rows keep their preset colours.
                    Assert.Equal(Color.Blue.ToArgb, grid.Rows(1).Cells("colour").Style.BackColor.ToArgb)
                    Assert.Equal(Color.Yellow.ToArgb, grid.Rows(3).Cells("colour").Style.BackColor.ToArgb)
                    ' Row 0 pairs with colour1, just as row 1 took colour2 from the ini, so this
                    ' change should come back as colour1.
                    grid.Rows(0).Cells("colour").Style.BackColor = Color.Purple
                    f.Button1.PerformClick()
                    Assert.Equal("Profile colours", closer.Titles.Single())
                End Using
                ' The file is read after the Using block has closed the form, so only what Button1
                ' wrote is checked.
                Dim json = IO.File.ReadAllText(ini)
                Assert.Contains("""colour1"":""" & Color.Purple.ToArgb & """", json)
                Assert.Contains("""condition1"":""Cold""", json)
            End Sub)
    End Sub
End Class
