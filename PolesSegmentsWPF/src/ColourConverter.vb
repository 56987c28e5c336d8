' Value converters for WPF bindings. ColourConverter1 turns a stored colour into an opaque
' SolidColorBrush, using the comma-separated text from modCommonStuff.GetRGB, and turns a Color
' back into an integer. UpliftConverter looks a pole number up in PolesDet and builds an "Uplift:
' Yes/No" caption. Each method that has a Try block shows any exception in a modal message box
' instead of rethrowing it.
Option Explicit On
Imports System.Globalization
Imports System.Windows.Data
Imports clsProfileCommon
Imports ProfileFunctions
Imports System.Windows.Media

Public Class ColourConverter1
    Implements IValueConverter

    ''' <summary>
    ''' The first three comma-separated parts are read as red, green and blue, and alpha is fixed at
    ''' 255. For example "12,34,56" gives a brush with R=12, G=34, B=56. Fewer than three parts or
    ''' non-numeric text raises an exception, so the method returns Nothing.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim rgbstring As String = modCommonStuff.GetRGB(value)
            Dim rgbaray As String() = rgbstring.Split(",")
            Dim col As New SolidColorBrush(Color.FromArgb(255, CInt(rgbaray(0)), CInt(rgbaray(1)), CInt(rgbaray(2))))
            Return col
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expects a Color and returns the integer from modCommonStuff.RGBtoInteger. A value that is
    ''' not a Color falls into the Catch and gives Nothing.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Dim col As Color = value
            Dim red As Int16 = col.R
            Dim green As Int16 = col.G
            Dim blue As Int16 = col.B

            Dim RGB As Integer = (red * 65536) + (green * 256) + blue
            RGB = modCommonStuff.RGBtoInteger(col)
            Return RGB
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function
End Class

Public Class UpliftConverter
    Implements IValueConverter
    ''' <summary>
    ''' A pole number not in PolesDet, or a pole whose Uplift is Nothing, gives an empty string so
    ''' the bound text stays blank. Otherwise the flag becomes, for example, "Uplift: Yes".
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim polenum = CStr(value)
            If PolesDet.Contains(polenum) Then
                Dim PR As ProfileFunctions.PoleDetails = PolesDet.Item(polenum)
                If Not IsNothing(PR.Uplift) Then
                    Dim shuprop As String = IIf(PR.Uplift, "Yes", "No")
                    Dim ret = "Uplift: " & shuprop
                    Return ret
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return ""
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

    End Function
End Class
