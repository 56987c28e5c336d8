' Wraps the native library's string-property access as a .NET String. PropGetStr calls PropGetStr2
' to get the character count for a property, then copies the text one character at a time through
' PropGetChar. PropGetChar takes only an index, so both calls must run back to back.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Partial Module Lcad


    Public Delegate Sub F_LCEVENT(ByVal hEvent As IntPtr)

    Declare Function PropGetStr2 Lib "Litecad.dll" Alias "lcPropGetStr2" _
        (ByVal hObject As IntPtr,
         ByVal idProp As Integer) As Integer

    Declare Function PropGetChar Lib "Litecad.dll" Alias "lcPropGetChar" _
        (ByVal iChar As Integer) As Integer


    Function PropGetStr(ByVal hObject As IntPtr, ByVal idProp As Integer) As String
        Dim k As Integer = PropGetStr2(hObject, idProp)
        ' A count of zero or less gives an empty string. For k = 3, the loop fetches indices 0, 1
        ' and 2 into a three-element array.
        If k > 0 Then
            Dim C(k - 1) As Char
            Dim iChar As Integer
            Dim i As Integer
            k = k - 1
            For i = 0 To k
                iChar = PropGetChar(i)
                C(i) = ChrW(iChar)
            Next
            Return New String(C)
        Else
            Return ""
        End If
    End Function

End Module
