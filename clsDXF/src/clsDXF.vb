''' <summary>
''' Writes a drawing exchange (DXF, R12 ASCII) file: the profile and the plan view put their lines,
''' polylines, texts and circles through it. Y values come already multiplied by Vs_DXF, X by the
''' caller where it scales. The entities section opens with the first entity unless the caller has
''' written its own header (the plan view does, ending it with the entities section open).
''' </summary>
Public Class clsDXF
    Protected OutF As IO.StreamWriter
    Public DXFFilename As String
    ''' <summary>Vertical and horizontal drawing scales (1000 / the scale the user gives).</summary>
    Public Vs_DXF As Single = 1
    Public Hs_DXF As Single = 1
    Private Entities As Boolean

    ''' <summary>
    ''' The DWG converter is outside code that is not shipped here, so only DXF is offered.
    ''' </summary>
    Public Shared Function ConverterIsThere() As Boolean
        Return False
    End Function

    Public Function Create(FileName As String) As Boolean
        Try
            DXFFilename = FileName
            OutF = New IO.StreamWriter(FileName, False, Text.Encoding.ASCII)
            Entities = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Close()
        OpenEntities()
        Pair(0, "ENDSEC")
        Pair(0, "EOF")
        OutF.Close()
    End Sub

    Public Sub DXFLine(x1 As Object, y1 As Object, z1 As Object, x2 As Object, y2 As Object, z2 As Object, Colour As Object, Layer As String, LineType As String)
        Entity("LINE", Layer, Colour, LineType)
        Point(10, x1, y1, z1)
        Point(11, x2, y2, z2)
    End Sub

    ''' <summary>
    ''' Seq 1 opens a polyline (its point is the header's, not a vertex), 2 adds a vertex and 3 adds
    ''' the last vertex and ends it. The line weight has no place in R12 and is not written.
    ''' </summary>
    Public Sub DXFPoly(Seq As Integer, x As Object, y As Object, z As Object, Colour As Object, Layer As String, Optional LineType As Object = "", Optional LineWeight As Object = "-1")
        If Seq = 1 Then
            Entity("POLYLINE", Layer, Colour, LineType)
            Pair(66, 1)
            Point(10, 0, 0, z)
        Else
            Entity("VERTEX", Layer, Colour, LineType)
            Point(10, x, y, z)
            If Seq = 3 Then Pair(0, "SEQEND") : Pair(8, Layer)
        End If
    End Sub

    Public Sub DXFText(x As Object, y As Object, z As Object, Height As Object, TheText As Object, Colour As Object, Style As String, Layer As String, Optional HAlign As Object = 0, Optional VAlign As Object = 0, Optional Rotation As Object = "0")
        Entity("TEXT", Layer, Colour, "")
        Point(10, x, y, z)
        Pair(40, Num(Height))
        Pair(1, TheText)
        Pair(50, Num(Rotation))
        If Style <> "" Then Pair(7, Style)
        ' An aligned text is placed by its alignment point (11), here the same point.
        If CInt(HAlign) <> 0 OrElse CInt(VAlign) <> 0 Then
            Pair(72, CInt(HAlign))
            Pair(73, CInt(VAlign))
            Point(11, x, y, z)
        End If
    End Sub

    Public Sub DXFCircle(x As Object, y As Object, z As Object, Radius As Object, Colour As Object, Layer As String)
        Entity("CIRCLE", Layer, Colour, "")
        Point(10, x, y, z)
        Pair(40, Num(Radius))
    End Sub

    Private Sub Entity(Name As String, Layer As String, Colour As Object, LineType As Object)
        OpenEntities()
        Pair(0, Name)
        Pair(8, If(Layer = "", "0", Layer))
        ' A negative colour or line type leaves it to the layer.
        If CInt(Colour) >= 0 Then Pair(62, CInt(Colour))
        If LineType.ToString <> "" AndAlso LineType.ToString <> "-1" Then Pair(6, LineType)
    End Sub

    Private Sub OpenEntities()
        If Entities Then Exit Sub
        Entities = True
        OutF.Flush()
        If OutF.BaseStream.Position = 0 Then
            Pair(0, "SECTION")
            Pair(2, "ENTITIES")
        End If
    End Sub

    Private Sub Point(Code As Integer, x As Object, y As Object, z As Object)
        Pair(Code, Num(x))
        Pair(Code + 10, Num(y))
        Pair(Code + 20, Num(z))
    End Sub

    Private Sub Pair(Code As Integer, Value As Object)
        OutF.WriteLine(Code.ToString.PadLeft(3))
        OutF.WriteLine(Value.ToString)
    End Sub

    Private Shared Function Num(v As Object) As String
        Return CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
