' Constructing StringingTables stores the given model in a module-level field and immediately
' shows frmStrTables as a modal dialog. The form is disposed when it closes, and the constructor
' returns only after that.
Imports PnWModel
Module modVariablesStringing
    Friend CellBackColour As Drawing.Color = Color.AliceBlue
    Friend HeaderBackColour As Drawing.Color = Color.Lavender
    ''' <summary>
    ''' Shared across the module; each constructor overwrites it, so the most recently created
    ''' instance's model is the one in use.
    ''' </summary>
    Friend api As clspnwmodel

End Module
Public Class StringingTables
    Dim DefFile As String = ""
    Public Sub New(api_ As clspnwmodel)
        Try
            api = api_
            ShowWindow()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Public Sub New(api_ As clspnwmodel, FileName As String)
        api = api_
        ' Handed to the form as InitialFileName; the one-argument constructor leaves it empty.
        DefFile = FileName
        ShowWindow()
    End Sub
    Private Sub ShowWindow()
        Try
            Using StrungTables As New frmStrTables
            StrungTables.InitialFileName = DefFile
            ' Reset before the dialog opens, so it cannot see a value left by an earlier showing.
            Structures.modVariables.TempFromSagTenForm = Nothing
            StrungTables.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
