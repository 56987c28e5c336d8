' Keeps one ground profile for drawing and lookup. GroundObject reads and writes the module-level
' glTableEX, so every instance shares a single ground table. The module-level _gndType decides how
' rows are read: chainage-level rows are used as entered, while the two angle types rebuild
' chainage, level, easting and northing from each row's distance and slope. Setting GlTable or
' calling InitialiseGroundTable fills the table and runs that rebuild. Draw, the extreme
' properties, GetENfromChainage and GroundHeightAtChainage then read the rows sorted by chainage.
' Option Compare Text makes string comparisons in the file case-insensitive.
Option Compare Text

Imports clsProfileCommon.module2
Imports System.Math

Public Module ProfileObjects

    Public MustInherit Class ProfileObject
        ''' <summary>
        ''' Shared by every subclass, so parameterless construction hands out Auto0, Auto1 and so on
        ''' across all kinds of profile object, in creation order.
        ''' </summary>
        Private Shared AutoIDCounter As Short
        Private _ID As String


        Public MustOverride Sub Draw()

        Public Sub New()
            _ID = "Auto" & AutoIDCounter.ToString()
            AutoIDCounter += 1
        End Sub

        ''' <summary>
        ''' Uses the ID as given; the shared counter is not advanced.
        ''' </summary>
        Public Sub New(ID As String)
            _ID = ID
        End Sub

        ''' <summary>
        ''' An ID to identify this object.  This ID is generally auto-generated - but can
        ''' be manually changed if desired for any reason.
        ''' </summary>
        Public Property ID() As String
            Get
                Return _ID
            End Get
            Set(ByVal Value As String)
                _ID = Value
            End Set
        End Property

    End Class

    Public Class GroundObject
        Inherits ProfileObject

        ''' <summary>
        ''' Sorted snapshot of the ground rows and its count, filled by GroundHeightAtChainage and
        ''' read by GetHeight_ChainageLevel, which relies on that call having just filled them.
        ''' </summary>
        Private dr_gnd As DataRow()
        Private drcnt As Short


        ''' <summary>
        ''' The profile's vertical exaggeration: Draw puts a level at level times this.
        ''' </summary>
        Public VerticalScale As Single = 10

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Draws the ground line, and each clearance line through the rows that give that clearance, as
        ''' polylines on the ground layer. The angle types start at chainage 0, level 0.
        ''' </summary>
        Public Overrides Sub Draw()
            Try
                Dim lines As New List(Of List(Of Double())) From {New List(Of Double()), New List(Of Double()), New List(Of Double())}
                ' The angle types measure from the profile start, so their ground line begins at
                ' the origin; chainage-level ground is drawn only through its own rows.
                If _gndType = GroundType.SlopeDistanceAngle Or _gndType = GroundType.ChainageAngle Then lines(0).Add({0, 0})
                ' Rows are taken in chainage order, so each polyline runs from low to high
                ' chainage whatever order the table holds.
                For Each r As DataRow In GlTable.Select(Nothing, "chainage")
                    lines(0).Add({r("chainage"), r("level")})
                    For c As Integer = 1 To 2
                        ' A clearance line only gets vertices at rows with a positive clearance,
                        ' joining straight across rows without one; level 3 with clearance1 2
                        ' gives a vertex at height 5, drawn at 50 with the default scale.
                        If Val(r("clearance" & c).ToString) > 0 Then lines(c).Add({r("chainage"), r("level") + r("clearance" & c)})
                    Next
                Next
                Dim g As New GUI.clsGUI
                g.SetToLayer(GUI.GUIcommon.lgnd)
                ' A list with fewer than two points cannot form a polyline and is skipped, so a
                ' clearance given on one row only is not drawn.
                For Each pts In lines.Where(Function(l) l.Count > 1)
                    Dim hLine As IntPtr = g.PolylineAdd(0, False, False)
                    For Each p In pts
                        ' Only the level is multiplied by VerticalScale; chainage is drawn at true
                        ' length.
                        g.PolylineVertex(hLine, IntPtr.Zero, p(0), p(1) * VerticalScale)
                    Next
                Next
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            End Try
        End Sub

        ''' <summary>
        ''' Makes the ground table if there is none, and gives an empty one flat ground at level 0 from
        ''' chainage 0 to 200 (for the angle types, one level reading 200 long).
        ''' </summary>
        Public Overridable Sub InitialiseGroundTable()
            ' distance and slope are the inputs for the angle types; chainage and level are the
            ' inputs for the other types and are computed for the angle types.
            If glTableEX Is Nothing Then
                glTableEX = New DataTable
                For Each col In {"distance", "slope", "chainage", "level", "clearance1", "clearance2"}
                    glTableEX.Columns.Add(col, GetType(Single))
                Next
                glTableEX.Columns.Add("easting", GetType(Double))
                glTableEX.Columns.Add("northing", GetType(Double))
                glTableEX.Columns.Add("comment", GetType(String))
            End If
            If glTableEX.Rows.Count = 0 Then
                ' For the angle types, RecalcAllChLevelEN adds one row of distance 200 at slope 0
                ' through InitializeGL and turns it into chainage 200, level 0.
                If _gndType = GroundType.SlopeDistanceAngle Or _gndType = GroundType.ChainageAngle Then
                    RecalcAllChLevelEN()
                Else
                    For Each ch In {0, 200}
                        Dim r As DataRow = glTableEX.NewRow
                        r("chainage") = ch : r("level") = 0 : r("easting") = ch : r("northing") = 0
                        r("clearance1") = 0 : r("clearance2") = 0
                        glTableEX.Rows.Add(r)
                    Next
                End If
            End If
        End Sub

        ''' <summary>The first and last chainage, and the lowest and highest level, of the ground; 0 with no ground.</summary>
        Public ReadOnly Property Xmin As Single
            Get
                Return Extreme("Min(chainage)")
            End Get
        End Property
        Public ReadOnly Property Xmax As Single
            Get
                Return Extreme("Max(chainage)")
            End Get
        End Property
        Public ReadOnly Property Ymin As Single
            Get
                Return Extreme("Min(level)")
            End Get
        End Property
        Public ReadOnly Property YMax As Single
            Get
                Return Extreme("Max(level)")
            End Get
        End Property

        ''' <summary>
        ''' DataTable.Compute returns DBNull when there are no values to aggregate, and that is
        ''' reported as 0.
        ''' </summary>
        Private Function Extreme(Aggregate As String) As Single
            Dim v As Object = GlTable.Compute(Aggregate, "")
            Return If(IsDBNull(v), 0, CSng(v))
        End Function

        ''' <summary>
        ''' The easting and northing of the ground line at a chainage, rounded to 2 places: between the
        ''' ground points on either side, in proportion; before the first or past the last point, on due
        ''' east from it. With no ground the chainage is the easting and the northing 0.
        ''' </summary>
        Public Function GetENfromChainage(Chainage As Single) As Structures.XY
            Dim rows() As DataRow = GlTable.Select(Nothing, "chainage")
            ' A point exactly at the chainage goes into after, so lo is strictly below and hi is
            ' at or above; lo and hi never share a chainage, and the division below cannot be by
            ' zero.
            Dim before = rows.Where(Function(r) r("chainage") < Chainage).ToArray
            Dim after = rows.Where(Function(r) r("chainage") >= Chainage).ToArray
            Dim E As Double = Chainage, N As Double = 0
            ' Past the last point, easting grows one for one with chainage: a last point at
            ' chainage 10, easting 106, northing 58 gives 108, 58 for chainage 12.
            If after.Length = 0 AndAlso before.Length > 0 Then
                Dim lo = before.Last
                E = lo("easting") + (Chainage - lo("chainage")) : N = lo("northing")
            ElseIf before.Length = 0 AndAlso after.Length > 0 Then
                Dim hi = after(0)
                E = hi("easting") - (hi("chainage") - Chainage) : N = hi("northing")
            ElseIf after.Length > 0 Then
                Dim lo = before.Last, hi = after(0)
                ' f is the fraction of the way from lo to hi: lo at chainage 0 (E 100, N 50) and
                ' hi at 10 (E 106, N 58) give f 0.5 and 103, 54 for chainage 5.
                Dim f As Double = (Chainage - lo("chainage")) / (hi("chainage") - lo("chainage"))
                E = lo("easting") + f * (hi("easting") - lo("easting")) : N = lo("northing") + f * (hi("northing") - lo("northing"))
            End If
            Return New Structures.XY With {.X = Math.Round(E, 2), .Y = Math.Round(N, 2)}
        End Function


        Public Property GlTable As DataTable
            Get
                Return glTableEX
            End Get
            Set(value As DataTable)
                ' The table is copied, so later changes to the caller's table do not reach the
                ' shared ground, and for the angle types the derived columns are rebuilt at once.
                glTableEX = value.Copy
                RecalcAllChLevelEN()
            End Set
        End Property

        ''' <summary>
        ''' Returns the estimated ground height at the given horizontal distance from start
        ''' </summary>
        Public Function GroundHeightAtChainage(DistanceFromStart As Single) As Single
            Try
                Dim height As Single
                ' Fills the fields that GetHeight_ChainageLevel reads, so this must run before
                ' that call.
                dr_gnd = GlTable.Select(Nothing, "chainage")
                drcnt = dr_gnd.Count
                If drcnt > 0 Then
                    ' At or past the last point, the level stays at the last level.
                    If DistanceFromStart >= dr_gnd(drcnt - 1).Item("chainage") Then
                        height = CType(dr_gnd(drcnt - 1).Item("level"), Single)
                    ElseIf DistanceFromStart <= dr_gnd(0).Item("chainage") And (Not (_gndType = GroundType.ChainageAngle) And Not (_gndType = GroundType.SlopeDistanceAngle)) Then
                        height = CType(dr_gnd(0).Item("level"), Single)
                    ElseIf DistanceFromStart <= dr_gnd(0).Item("chainage") And (_gndType = GroundType.ChainageAngle Or _gndType = GroundType.SlopeDistanceAngle) Then
                        ' The angle types start from level 0 at chainage 0, so before the first
                        ' point the level grows in proportion: a first point at chainage 200,
                        ' level 10 gives 2.5 at a distance of 50.
                        height = CType((DistanceFromStart / dr_gnd(0).Item("chainage")) * dr_gnd(0).Item("level"), Single)
                    Else
                        height = Me.GetHeight_ChainageLevel(DistanceFromStart)
                    End If
                Else
                    height = 0
                End If
                Return Math.Round(height, 3)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
                Return 0
            End Try

        End Function


        Private Function GetHeight_ChainageLevel(Chainage As Single) As Single
            Try
                ' Walks the segments in chainage order and interpolates in the first one whose
                ' upper end is at or beyond the chainage; points (0, 2) and (10, 6) give 3 at
                ' chainage 2.5. The caller only sends chainages above the first point and below
                ' the last, so a segment is found there; otherwise 0 is returned.
                For i As Integer = 0 To drcnt - 2
                    If Chainage <= dr_gnd(i + 1).Item("chainage") Then
                        Return Math.Round(dr_gnd(i).Item("level") + ((((Chainage - dr_gnd(i).Item("chainage")) / (dr_gnd(i + 1).Item("chainage") - dr_gnd(i).Item("chainage"))) * (dr_gnd(i + 1).Item("level") - dr_gnd(i).Item("level")))), 3)
                    End If
                Next
                Return 0
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
                Return 0
            End Try
        End Function

        Private Sub RecalcAllChLevelEN()
            Dim np, lp As DataRow
            Dim diff_distance_level As Single
            Dim diff_easting_northing As Single

            Try
                ' ChainageLevel and SOLNOTRA rows already hold chainage and level, so they are
                ' left as they are.
                Select Case _gndType
                    Case GroundType.ChainageLevel
                        Exit Select
                    Case GroundType.SOLNOTRA
                        Exit Select
                    Case GroundType.SlopeDistanceAngle
                        ' An empty table first gets one starting row, so the loop has a row to
                        ' compute.
                        Call InitializeGL()
                        ' Rows are chained in table order, not chainage order: each row adds its
                        ' step to the previous row's chainage and level, so reordering the rows
                        ' changes the profile.
                        For r As Int16 = 0 To GlTable.Rows.Count - 1
                            lp = GlTable.Rows(r)
                            ' distance runs along the slope and slope is in degrees: distance 10
                            ' at 30 degrees adds 5 to level and 8.66 to chainage.
                            diff_distance_level = lp.Item("distance") * Sin(((lp.Item("slope") * PI / 180)))
                            diff_easting_northing = lp.Item("distance") * Cos(((lp.Item("slope") * PI / 180)))
                            If r = 0 Then
                                'First row
                                lp.Item("chainage") = diff_easting_northing
                                lp.Item("level") = diff_distance_level
                            Else
                                'Second and subsequent row
                                np = GlTable.Rows(r - 1)
                                lp.Item("chainage") = np.Item("chainage") + diff_easting_northing
                                lp.Item("level") = np.Item("level") + diff_distance_level
                            End If
                            ' The angle types hold no plan position, so the line is laid due east,
                            ' with easting equal to chainage and northing 0.
                            lp.Item("easting") = lp.Item("chainage")
                            lp.Item("northing") = 0
                        Next
                        Exit Select
                    Case GroundType.ChainageAngle
                        Call InitializeGL()
                        For r As Int16 = 0 To GlTable.Rows.Count - 1
                            lp = GlTable.Rows(r)
                            ' Here distance is horizontal, so it adds straight to chainage, and
                            ' the rise is distance times the tangent: distance 10 at 45 degrees
                            ' adds 10 to level.
                            diff_distance_level = lp.Item("distance") * Tan(((lp.Item("slope") * PI / 180)))
                            If r = 0 Then
                                'First row
                                lp.Item("chainage") = lp.Item("distance")
                                lp.Item("level") = diff_distance_level
                            Else
                                'Second and subsequent row
                                np = GlTable.Rows(r - 1)
                                lp.Item("chainage") = np.Item("chainage") + lp.Item("distance")
                                lp.Item("level") = np.Item("level") + diff_distance_level
                            End If
                            lp.Item("easting") = lp.Item("chainage")
                            lp.Item("northing") = 0
                        Next
                        Exit Select
                End Select
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            End Try
        End Sub

#Region "InitializeGL() inc SDA only"

        Private Sub InitializeGL()
            Try
                ' Only an empty table gets this row; its chainage and level are left for the
                ' caller's loop to fill.
                If Not (GlTable.Rows.Count > 0) Then
                    'Create initial dummy values
                    Dim glRow As DataRow
                    glRow = GlTable.NewRow
                    glRow.Item("distance") = 200
                    glRow.Item("slope") = 0
                    GlTable.Rows.Add(glRow)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            End Try
        End Sub

#End Region


    End Class

End Module
