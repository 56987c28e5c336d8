' Holds the profiler's shared objects: the GUI wrapper, and a calculation object built over the
' common ground, segment and pole tables. It also provides a WPF converter between integer colour
' codes and colours.
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Media
Imports clsProfileCommon
Imports GUI
Imports Microsoft.Win32
Imports PnWModel
Imports ProfileFunctions
Imports ProfileCalcs
Module modProfiler
    Friend GUI As New GUI.clsGUI
    Friend ProfilerClass As ProfileFunctions.clsProfileFunctions
    ''' <summary>
    ''' Built when the module is first used, over the shared tables from modCommonStuff.
    ''' </summary>
    Friend ProfileCalcs As New ProfileCalcs.clsProfileCalcs(ProfileFunctions.modCommonStuff.GroundLine, ProfileFunctions.modCommonStuff.CCTsegs, ProfileFunctions.modCommonStuff.dt_profpoles, ProfileFunctions.modCommonStuff.dt_ground, ProfileFunctions.modCommonStuff.Dt_profobject)
    Friend ProfileCommon As clsProfileCommon.ProfileCommon
    Friend apiModel As clspnwmodel
    Friend SerialNo As String
End Module

Public Class ColourConverter1
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Try
            ' GetRGB gives a comma-separated red, green, blue string. Each part becomes a byte of
            ' a fully opaque brush. A part outside 0–255, or fewer than three parts, is caught and
            ' returns Nothing.
            Dim c As String = GetRGB(CInt(value))
            Dim array As String() = c.Split(New Char() {","c})
            Dim value2 As New SolidColorBrush(Color.FromArgb(255, CByte(array(0)), CByte(array(1)), CByte(array(2))))
            Return value2
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expects a Color. The integer returned comes from RGBtoInteger. Anything else is caught and
    ''' returns Nothing.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Try
            Dim colour As Color = CType(value, Color)
            Dim red As Short = colour.R
            Dim green As Short = colour.G
            Dim blue As Short = colour.B
            Dim col As Integer = red * &H10000 + green * &H100 + blue
            col = RGBtoInteger(colour)
            Return col
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function
End Class
