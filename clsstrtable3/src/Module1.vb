Imports System.data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports PNP = PNWCommon.modPnP

Module Module1

    ''' <summary>
    ''' Public module fields are visible program-wide; nothing here sets or reads them.
    ''' </summary>
    Public mXMLf, mLoadsxml As String
    Public ds, dsloads As DataSet

    ''' <summary>
    ''' Rounds to two decimals; the floating-point division means a zero tension with a nonzero load
    ''' gives infinity instead of raising an error.
    ''' </summary>
    Function SagCalc0(wt As Single, span As Single, tens As Single) As Single
        ' Parabolic mid-span sag w*L^2/(8T), e.g. wt 2, span 100, tens 1000 gives 2.5.
        SagCalc0 = Math.Round(wt * span ^ 2 / (8 * tens), 2)
    End Function

    Private Sub CalcLoadedWt()
        Dim ua, ub, uc, ud As Single
    End Sub

End Module
