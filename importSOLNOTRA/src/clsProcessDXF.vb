''' <summary>
''' Reads a DXF file drawn in easting/northing/elevation: points, vertices and line ends on the
''' ground layer become ground points, each chainage the running plan distance from the one before
''' (as the text import counts it); a LINE on the pole layer standing upright (the same easting and
''' northing at both ends) becomes a pole of its height, named by a TEXT on that layer at its foot,
''' else "Auto" and its number, its length the height as the text import takes it.
''' </summary>
Friend Class clsProcessDXF
    Friend dt_ground2 As DataTable
    Friend FileToProcess As String
    Friend sGndLayer As String
    Friend PolesLayer As String

    Friend Sub DoProcessing()
        Dim lines() As String = IO.File.ReadAllLines(FileToProcess)
        Dim i As Integer = Array.FindIndex(lines, Function(s) s.Trim = "ENTITIES")
        If i < 0 Then
            MsgBox("Not a valid DXF file", MsgBoxStyle.Exclamation, "Import DXF")
            Exit Sub
        End If
        ' Each entity is its 0 pair and the pairs up to the next one.
        Dim ents As New List(Of List(Of (Code As Integer, Value As String)))
        For j As Integer = i + 1 To lines.Length - 2 Step 2
            If lines(j + 1).Trim = "ENDSEC" Then Exit For
            Dim code As Integer = CInt(lines(j).Trim)
            If code = 0 Then ents.Add(New List(Of (Code As Integer, Value As String)))
            If ents.Count > 0 Then ents.Last.Add((code, lines(j + 1).Trim))
        Next

        Dim dist As Double, lastE, lastN As Double, first As Boolean = True
        Dim uprights As New List(Of (E As Double, N As Double, Ht As Double))
        Dim labels As New List(Of (E As Double, N As Double, Text As String))
        For Each ent In ents
            Dim layer As String = ent.FirstOrDefault(Function(p) p.Code = 8).Value
            Dim v = Function(code As Integer) Val(ent.FirstOrDefault(Function(p) p.Code = code).Value)
            If layer = sGndLayer Then
                Dim pts As New List(Of (E As Double, N As Double, Z As Double))
                Select Case ent(0).Value
                    Case "POINT", "VERTEX"
                        pts.Add((v(10), v(20), v(30)))
                    Case "LINE"
                        pts.Add((v(10), v(20), v(30)))
                        pts.Add((v(11), v(21), v(31)))
                End Select
                For Each pt In pts
                    If Not first Then dist += Math.Sqrt((pt.E - lastE) ^ 2 + (pt.N - lastN) ^ 2)
                    ' A line that starts where the last point was adds no point twice.
                    If first OrElse pt.E <> lastE OrElse pt.N <> lastN Then PutInGroundDataPoint(dt_ground2, dist, pt.Z, pt.E, pt.N)
                    first = False
                    lastE = pt.E : lastN = pt.N
                Next
            ElseIf layer = PolesLayer Then
                If ent(0).Value = "LINE" AndAlso v(10) = v(11) AndAlso v(20) = v(21) Then uprights.Add((v(10), v(20), Math.Abs(v(31) - v(30))))
                If ent(0).Value = "TEXT" Then labels.Add((v(10), v(20), ent.First(Function(p) p.Code = 1).Value))
            End If
        Next

        Dim n As Integer = 0
        For Each up In uprights
            ' The pole stands at the ground point under it (within 0.1, as poles_EN rows are
            ' matched), so it takes that point's chainage.
            Dim g = dt_ground2.Select().FirstOrDefault(Function(r) Math.Abs(r("easting") - up.E) < 0.1 AndAlso Math.Abs(r("northing") - up.N) < 0.1)
            If g Is Nothing Then Continue For
            n += 1
            Dim lbl = labels.FirstOrDefault(Function(l) Math.Abs(l.E - up.E) < 0.1 AndAlso Math.Abs(l.N - up.N) < 0.1)
            PutinPole(modPutDataIntoDB.dt_pole, g("chainage"), up.E, up.N, If(lbl.Text, "Auto" & n), up.Ht, up.Ht)
        Next
    End Sub
End Class
