''' <summary>
''' The database in memory: collections keyed by code (the _orig ones hold the raw database
''' values) and copies of the tables, filled by APICommon's loaders.
''' </summary>
Public Module modDBs
    Public CondDB As New Collection
    Public CondDB_orig As New Collection
    Public CondTable_orig As DataTable
    Public ConstrDB As New Collection
    Public Constructions_table As DataTable
    Public PlantDB As New Collection
    Public Poles_table As DataTable
    Public Poles_table_temp As DataTable
    Public Soil_table As DataTable
    Public SpeciesDB As New Collection
    Public StaysDB As New Collection
    Public StructuresDB As New Collection
    Public StructuresDB_orig As New Collection
    Public StructuresDB_temp As New Collection
    Public StructuresDB_temp_orig As New Collection
    Public WireFiles As DataTable

    ''' <summary>
    ''' Finds a pole type in StructuresDB, then in the custom types of StructuresDB_temp. With Copy a
    ''' custom type is added to StructuresDB, flagged AddedFromTemp, and the flag in the result says
    ''' so. Empty or "user defined" gives, without a message, a type with no limits that is round,
    ''' as IsPoleRound counts a pole without a structure.
    ''' </summary>
    Public Function GetPoleStructure(sPoleType As String, Optional Copy As Boolean = False) As (StructParameters?, Boolean)
        Try
            If sPoleType.Trim.Length <= 0 OrElse sPoleType.ToLower = "user defined" Then Return (New StructParameters With {.geometry = True}, False)
            Dim aColl As Collection
            Dim newType As Boolean = False
            If StructuresDB.Contains(sPoleType) Then
                aColl = StructuresDB
            ElseIf StructuresDB_temp.Contains(sPoleType) Then
                aColl = StructuresDB_temp
                newType = True
            Else
                MsgBox($"Pole type {sPoleType} was not found", MsgBoxStyle.Critical, "Pole Types")
                Return (Nothing, False)
            End If
            Dim retStru As StructParameters = aColl(sPoleType)
            If newType AndAlso Copy Then
                retStru.AddedFromTemp = True
                StructuresDB.Add(retStru, sPoleType)
                Return (retStru, True)
            End If
            Return (retStru, False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "GetPoleStructure")
            Return (Nothing, False)
        End Try
    End Function
End Module
