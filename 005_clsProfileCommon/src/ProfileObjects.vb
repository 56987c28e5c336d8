Option Compare Text

Imports clsProfileCommon.module2
Imports System.Math

Public Module ProfileObjects

    Public MustInherit Class ProfileObject
        Private Shared AutoIDCounter As Short
        Private _ID As String


        Public MustOverride Sub Draw()

        Public Sub New()
            ' The counter is shared by all ProfileObject instances, giving Auto0, Auto1 and so on.
            _ID = "Auto" & AutoIDCounter.ToString()
            AutoIDCounter += 1
        End Sub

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

        Private dr_gnd As DataRow()
        Private drcnt As Short


        Public Sub New()

        End Sub

        Public Overrides Sub Draw()

        End Sub


        Public Property GlTable As DataTable
            Get
                Return glTableEX
            End Get
            Set(value As DataTable)
                ' Storing a copy keeps later edits to the caller's table out of the profile. The
                ' copy goes into the module-level glTableEX, so every GroundObject shares it.
                glTableEX = value.Copy
                ' Only slope-distance and chainage-angle data get derived columns filled in. Other
                ' ground types keep their rows as given.
                RecalcAllChLevelEN()
            End Set
        End Property

        ''' <summary>
        ''' Returns the estimated ground height at the given horizontal distance from start
        ''' </summary>
        Public Function GroundHeightAtChainage(DistanceFromStart As Single) As Single
            Try
                Dim height As Single
                ' This sets the sorted rows and count that GetHeight_ChainageLevel reads, so it
                ' must run first.
                dr_gnd = GlTable.Select(Nothing, "chainage")
                drcnt = dr_gnd.Count
                If drcnt > 0 Then
                    ' Beyond the last row the profile stays flat at the last level.
                    If DistanceFromStart >= dr_gnd(drcnt - 1).Item("chainage") Then
                        height = CType(dr_gnd(drcnt - 1).Item("level"), Single)
                    ElseIf DistanceFromStart <= dr_gnd(0).Item("chainage") And (Not (_gndType = GroundType.ChainageAngle) And Not (_gndType = GroundType.SlopeDistanceAngle)) Then
                        height = CType(dr_gnd(0).Item("level"), Single)
                    ElseIf DistanceFromStart <= dr_gnd(0).Item("chainage") And (_gndType = GroundType.ChainageAngle Or _gndType = GroundType.SlopeDistanceAngle) Then
                        ' Angle types start at level 0 at chainage 0, and the first segment is
                        ' scaled from there. A first row at chainage 200, level 10, queried at 50,
                        ' gives 2.5.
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
                For i As Integer = 0 To drcnt - 2
                    If Chainage <= dr_gnd(i + 1).Item("chainage") Then
                        ' Linear interpolation between the bracketing rows. Chainage 100 level 5
                        ' and chainage 200 level 9, queried at 150, give 7.
                        Return Math.Round(dr_gnd(i).Item("level") + ((((Chainage - dr_gnd(i).Item("chainage")) / (dr_gnd(i + 1).Item("chainage") - dr_gnd(i).Item("chainage"))) * (dr_gnd(i + 1).Item("level") - dr_gnd(i).Item("level")))), 3)
                    End If
                Next
                Return 0
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Private Sub RecalcAllChLevelEN()
            Dim np, lp As DataRow
            Dim diff_distance_level As Single
            Dim diff_easting_northing As Single

            Try
                Select Case _gndType
                    Case GroundType.ChainageLevel
                        Exit Select
                    Case GroundType.SOLNOTRA
                        Exit Select
                    Case GroundType.SlopeDistanceAngle
                        Call InitializeGL()
                        For r As Int16 = 0 To GlTable.Rows.Count - 1
                            lp = GlTable.Rows(r)
                            ' Slope is in degrees, and the reading is split into rise and
                            ' horizontal run. Distance 100 at 30 degrees gives rise 50 and run
                            ' 86.603.
                            diff_distance_level = lp.Item("distance") * Sin(((lp.Item("slope") * PI / 180)))
                            diff_easting_northing = lp.Item("distance") * Cos(((lp.Item("slope") * PI / 180)))
                            If r = 0 Then
                                'First row
                                lp.Item("chainage") = diff_easting_northing
                                lp.Item("level") = diff_distance_level
                            Else
                                'Second and subsequent row
                                np = GlTable.Rows(r - 1)
                                ' Each row is relative to the previous one, so values accumulate
                                ' in row order.
                                lp.Item("chainage") = np.Item("chainage") + diff_easting_northing
                                lp.Item("level") = np.Item("level") + diff_distance_level
                            End If
                            ' The profile is laid along the easting axis, with northing always 0.
                            lp.Item("easting") = lp.Item("chainage")
                            lp.Item("northing") = 0
                        Next
                        Exit Select
                    Case GroundType.ChainageAngle
                        Call InitializeGL()
                        For r As Int16 = 0 To GlTable.Rows.Count - 1
                            lp = GlTable.Rows(r)
                            ' Here distance is already horizontal, so rise is distance times
                            ' tangent. Distance 100 at 45 degrees gives a rise of 100.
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
                ' An empty table gets one flat 200-unit segment, which yields chainage 200 and
                ' level 0.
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
