' Shared module-level state: the wire-data file name and folder under the common application-data
' path, the database name, a unit flag, a unit-dependent standard density, selected conductor rows
' and a results dictionary.
Imports System.Data
Imports System.Data.SqlClient

Imports SagCalcOneInstalation
Imports PnWModel
Imports System.Collections.Generic

Public Module modVars

	Friend Const StressStrainFilename As String = "wirefilesdata.xml"
	Friend datapath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires"
	Public dbName As String = ""
	Public InterfaceIsMetric As Boolean = False
	Public ReadOnly Property StdDensity() As Single
		Get
			' The unit choice comes from clspnwmodel.Metric, not from InterfaceIsMetric.
			If clspnwmodel.Metric Then
					Return 900
			Else
				Return 56.6563
			End If
		End Get
	End Property
		Public conductor_selected() As DataRow
		Public conductor_fake() As DataRow

		Friend _AllResults As New Dictionary(Of String, Object)
End Module
