''' <summary>
''' One field measurement of a span, from which the mid-span sag is worked out: the attachment
''' heights at the left and right poles, the height of the conductor measured in the span at a
''' distance from the left pole, the ground offset, the span and the temperature at the time.
''' </summary>
Public Class SagFromFieldObject
    Public DistFromLeft As Single
    Public LAttHt As Single
    Public MidClearance As Single
    Public Offset As Single
    Public RAttHt As Single
    Public Sag As Single
    Public Span As Single
    Public Temp As Single

    ''' <summary>
    ''' The measurement as JSON. A saved tipload project keeps it as "key;" followed by this text.
    ''' </summary>
    Public ReadOnly Property Values As String
        Get
            Dim d As New Dictionary(Of String, Single) From {{"DistFromLeft", DistFromLeft}, {"LAttHt", LAttHt},
                {"MidClearance", MidClearance}, {"Offset", Offset}, {"RAttHt", RAttHt}, {"Sag", Sag}, {"Span", Span}, {"Temp", Temp}}
            Return New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(d)
        End Get
    End Property

    ''' <summary>
    ''' Reads back text written as "key;" & Values and returns the key.
    ''' </summary>
    Public Function InsertValues(ByVal json As String) As Integer
        Dim i As Integer = json.IndexOf(";")
        Dim d = New System.Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Single))(json.Substring(i + 1))
        DistFromLeft = d("DistFromLeft")
        LAttHt = d("LAttHt")
        MidClearance = d("MidClearance")
        Offset = d("Offset")
        RAttHt = d("RAttHt")
        Sag = d("Sag")
        Span = d("Span")
        Temp = d("Temp")
        Return CInt(json.Substring(0, i))
    End Function
End Class
