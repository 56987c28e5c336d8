' Reads a string property from the native drawing library. PropGetStr2 returns the string's
' length, and PropGetChar then fetches it one character at a time by index, so the character reads
' must come after the length call for the same property.
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Markup
Imports clsProfileCommon
Imports GUI
Imports Microsoft.Win32
Imports ProfileCalcs
Imports ProfileFunctions
Imports PnWModel
Imports Structures
Imports WPFProfileGUI
Imports APICommon


Partial Module Lcad
    Public Delegate Sub F_LCEVENT(hEvent As IntPtr)

#Region "API functions"
    <DllImport("Litecad3.dll", EntryPoint:="lcPropGetStr2", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function PropGetStr2(hObject As IntPtr, idProp As Integer) As Integer

    End Function

    <DllImport("Litecad3.dll", EntryPoint:="lcPropGetChar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function PropGetChar(iChar As Integer) As Integer

    End Function

    Public Function PropGetStr(hObject As IntPtr, idProp As Integer) As String
        Dim iLen As Integer, c() As Char
        Dim iChar As Integer
        iLen = PropGetStr2(hObject, idProp)
        If iLen > 0 Then
            ReDim c(iLen - 1)
            ' The last index is one less than the length, so a length of 3 reads indices 0, 1 and
            ' 2.
            iLen = iLen - 1
            For i = 0 To iLen
                iChar = PropGetChar(i)
                c(i) = ChrW(iChar)
            Next
            Return New String(c)
        Else
            Return ""
        End If
    End Function
#End Region

End Module
