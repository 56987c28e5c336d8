''' <summary>
''' A pole of the profile: where it stands, its size, constructions and stays, and the handles of what
''' is drawn for it. ProfileFunctions.PoleDetails draws it.
''' </summary>
Public Class PoleDetails
    Public PoleID As String
    ''' <summary>Chainage, and the ground level there.</summary>
    Public Ch, gndLevel As Single
    ''' <summary>Height above ground, depth sunk and length.</summary>
    Public HtAG, Sink, Length As Single
    Public Struct As String
    Public Stayed As Boolean
    ''' <summary>Construction codes and their attachment heights, ";" between them.</summary>
    Public Constr, ConstrAtt As String
    ''' <summary>The text shown while the cursor is on the pole.</summary>
    Public Details As String
    Public Colour As Integer
    Public Uplift As Boolean
    ''' <summary>The drawn pole line and its id in the drawing, the ID label and the marker text.</summary>
    Public Handle As IntPtr
    Public EntityID As Integer
    Public LabelHdl, MarkerHdl As IntPtr

    ''' <summary>
    ''' Writes into this pole's included attachment rows the change of direction of each segment's
    ''' line at the pole, in degrees from the poles' eastings and northings: 0 on a straight line, 90
    ''' at a right angle. A row where the pole ends its segment is left as it is.
    ''' </summary>
    Public Sub getdeviations()
        Try
            For Each att As DataRow In dt_seg_attpt_pc.Select("id='" & PoleID.Replace("'", "''") & "' AND include")
                Dim pts() As DataRow = dt_seg_attpt_pc.Select("strsection='" & CStr(att("strsection")).Replace("'", "''") & "' AND include", "chain")
                Dim i As Integer = Array.IndexOf(pts, att)
                If i > 0 AndAlso i < pts.Length - 1 Then
                    Dim a = PoleEN(pts(i - 1)("id")), b = PoleEN(PoleID), c = PoleEN(pts(i + 1)("id"))
                    Dim turn As Double = Math.Atan2(c(1) - b(1), c(0) - b(0)) - Math.Atan2(b(1) - a(1), b(0) - a(0))
                    ' Brought into -180..180 degrees before its size is taken.
                    turn = Math.IEEERemainder(turn, 2 * Math.PI)
                    att("deviation") = Math.Round(Math.Abs(turn) * 180 / Math.PI, 1).ToString()
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Function PoleEN(ID As String) As Double()
        Dim r As DataRow = dt_profpoles_pc.Select("id='" & ID.Replace("'", "''") & "'")(0)
        Return {CDbl(r("easting")), CDbl(r("northing"))}
    End Function

End Class
