Partial Public Class clsBririRex
    ' Members the callers (clsPoleStrength, TipLoadModele) use under the names PnWModel's clspnwmodel gives them.

    ''' <summary>The options dictionary; the name callers use for CommonInfo.</summary>
    Public Shared ReadOnly Property Options As Dictionary(Of String, Object)
        Get
            Return CommonInfo
        End Get
    End Property

    ''' <summary>Adds or updates a pole in the structures DB (Permanent) or the poles table, as clspnwmodel.AddPole2DB.</summary>
    Public Function AddPole2DB(aDict As Dictionary(Of String, String), Permanent As Boolean, Optional StrengthGroup As Short = 0) As Boolean
        Dim res As Boolean = mAPICommon.mAddPole2DB(aDict, Permanent, StrengthGroup)
        If Permanent Then
            ClearCollections()
            LoadDBsFromXML_reload()
        End If
        Return res
    End Function
End Class
