' Validates an edited pole row in a DataGrid and then fills in derived fields. The ID, chainage
' and height checks run in that order and stop at the first failure. Only a row that passes all
' three gets its easting/northing, length, sunk and diameter updated and a changed ID passed to
' RenamePole. clsUI.OldChainage and clsUI.IDoldValue are compared with the row's current values to
' detect those changes.
Option Compare Text
Imports System.Windows.Controls
Imports ProfileFunctions
Imports clsProfileCommon
Imports Structures
Imports PNWModel

Public Class PoleRowVal
    Inherits ValidationRule
    Public Overrides Function Validate(value As Object, cultureInfo As Globalization.CultureInfo) As ValidationResult
        Try
            If modPSW.FormLoading Then Return ValidationResult.ValidResult
            ' A new-item placeholder row is accepted without any checks.
            If Not value.owner.isnewitem Then
                Dim dr As DataGridRow = value.owner
                If IsDBNull(dr.Item("id")) OrElse dr.Item("id").ToString.Trim.Length = 0 Then
                    Return New ValidationResult(False, "Insert a Pole ID")
                End If

                If IsDBNull(dr.Item("distance")) OrElse dr.Item("distance") <= 0 Then
                    Return New ValidationResult(False, "Insert a valid Chainage")
                End If


                If IsDBNull(dr.Item("heightag")) OrElse dr.Item("heightag") <= 0 Then
                    Return New ValidationResult(False, "Insert a valid pole Height")
                End If
                If Not FormLoading Then
                    ' Coordinates are recomputed only when the chainage moved by more than 0.05.
                    ' From 100.00, a new value of 100.04 keeps the stored easting/northing, while
                    ' 100.10 recalculates them from the ground line.
                    If Math.Abs(dr.Item("distance") - clsUI.OldChainage) > 0.05 Then
                        Dim XY = modCommonStuff.GroundLine.GetENfromChainage(dr.Item("distance"))
                        dr.Item("easting") = XY.X
                        dr.Item("northing") = XY.Y
                    End If
                End If
                ' A missing length defaults to the height above ground with nothing sunk. This
                ' must run before the diameter step, which needs a length.
                If IsDBNull(dr.Item("length")) And Not IsDBNull(dr.Item("heightag")) Then
                    dr.Item("length") = dr.Item("heightag")
                    dr.Item("sunk") = 0
                End If

                If IsDBNull(dr.Item("diam")) And Not IsDBNull(dr.Item("length")) Then
                    ' A diameter is derived only for round poles.
                    If IsPoleRound(dr.Item("structure")) Then
                        dr.Item("diam") = _apiModel.CalcAveDiam(dr.Item("length"), "")
                    Else
                    End If
                End If


                If Not clsUI.IDoldValue = "" Then
                    ' Option Compare Text makes this comparison case-insensitive, so changing "P1"
                    ' to "p1" does not rename the pole.
                    If Not dr.Item("id") = clsUI.IDoldValue Then
                        Dim id As String = dr.Item("id")
                        RenamePole(id, clsUI.IDoldValue)
                    End If
                End If


                Return ValidationResult.ValidResult

            Else
                Return ValidationResult.ValidResult

            End If

        Catch ex As Exception
            ' The row is marked invalid with the exception text as its error.
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return New ValidationResult(False, ex.Message)
        End Try


    End Function

End Class
