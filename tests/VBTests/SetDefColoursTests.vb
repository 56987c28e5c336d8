Public Class SetDefColoursTests
    <Fact>
    Public Sub SaveWritesTheChangedColourToPnwIni()
        Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SylaVia", "polesnwires")
        IO.Directory.CreateDirectory(dir)
        Dim ini = IO.Path.Combine(dir, "pnw.ini")
        Dim saved = If(IO.File.Exists(ini), IO.File.ReadAllText(ini), Nothing)
        Try
            IO.File.WriteAllText(ini, "{""profilerccttemp"":{""condition1"":""Cold"",""temp1"":""5"",""colour2"":""" & Color.Blue.ToArgb & """}}")
            Using f As New SetDefColours.Form1, closer As New ModalCloser
                f.Show()
                Dim grid = f.dgTemps
                Assert.Equal("Cold", grid.Rows(0).Cells("templabel").Value)
                ' colour2 comes from the ini; the other rows keep their preset colours.
                Assert.Equal(Color.Blue.ToArgb, grid.Rows(1).Cells("colour").Style.BackColor.ToArgb)
                Assert.Equal(Color.Yellow.ToArgb, grid.Rows(3).Cells("colour").Style.BackColor.ToArgb)
                grid.Rows(0).Cells("colour").Style.BackColor = Color.Purple
                f.Button1.PerformClick()
                Assert.Equal("Profile colours", closer.Titles.Single())
            End Using
            Dim json = IO.File.ReadAllText(ini)
            Assert.Contains("""colour1"":""" & Color.Purple.ToArgb & """", json)
            Assert.Contains("""condition1"":""Cold""", json)
        Finally
            If saved Is Nothing Then IO.File.Delete(ini) Else IO.File.WriteAllText(ini, saved)
        End Try
    End Sub
End Class
