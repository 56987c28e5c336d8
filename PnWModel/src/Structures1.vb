''' <summary>
''' Holds every figure computed for one wind angle: Single values, mostly stored as x and y pairs, a
''' download group, an overtension flag, a Collection and a string. Clear puts one instance back to
''' its starting numbers, so a single variable can be reused from one angle to the next. Dim inside
''' a Structure declares Public fields, so other code reads and writes these values directly rather
''' than through methods.
''' </summary>
Public Module Structures1
    ''' <summary>
    ''' Load results for one wind angle. As a structure it is copied on assignment, but
    ''' OverTensioned is a reference, so copies share one Collection.
    ''' </summary>
    Public Structure loadsByWindAngle
        ''' <summary>
        ''' Every Single field starts at 0 in a new instance and is set back to 0 by Clear, so a
        ''' figure that was never set and a cleared one look the same.
        ''' </summary>
        Dim xWindOnStructure As Single
        Dim yWindOnStructure As Single
        Dim xWindOnStructureCust As Single
        Dim yWindOnStructureCust As Single
        Dim xWindOnStructureMaint As Single
        Dim yWindOnStructureMaint As Single
        Dim xPlantLoad_MWL As Single
        Dim yPlantLoad_MWL As Single
        Dim xPlantLoad_maint As Single
        Dim yPlantLoad_maint As Single
        Dim xPlantLoad_cust As Single
        Dim yPlantLoad_cust As Single
        ''' <summary>
        ''' xPlantLoad and yPlantLoad have no suffix, unlike the _MWL, _maint and _cust variants
        ''' above them. Clear zeroes all of these alike, so no variant keeps its value across a
        ''' call.
        ''' </summary>
        Dim xPlantLoad As Single
        Dim yPlantLoad As Single
        Dim resultantAngle As Single
        Dim download As Single
        Dim downloadCond_MWL As Single
        Dim downloadCond_maint As Single
        Dim downloadCond_cust As Single
        Dim downloadCond As Single
        Dim StayLoad As Single
        Dim xCondLoad As Single
        Dim yCondLoad As Single
        Dim xCrossArmLoad_MWL As Single
        Dim yCrossArmLoad_MWL As Single
        Dim xCrossArmLoad As Single
        Dim yCrossArmLoad As Single
        Dim xInsulatorLoad As Single
        Dim yInsulatorLoad As Single
        Dim xDeadWtVertPole As Single
        Dim yDeadWtVertPole As Single
        Dim xDeadWtVertCond As Single
        Dim yDeadWtVertCond As Single
        Dim xBrokenCondLoad As Single
        Dim yBrokenCondLoad As Single
        Dim xMaintLoad As Single
        Dim yMaintLoad As Single
        Dim xWindSpan_MWL As Single
        Dim yWindSpan_MWL As Single
        Dim xWindSpan_Cust As Single
        Dim yWindSpan_Cust As Single
        Dim xWindSpan As Single
        Dim yWindSpan As Single
        Dim xWindSpanMaint As Single
        Dim yWindSpanMaint As Single
        Dim xFtMWL As Single
        Dim yFtMWL As Single
        Dim xFtCust As Single
        Dim yFtCust As Single
        Dim yFt As Single
        Dim xFt As Single
        Dim xMWL As Single
        Dim xMWL_unstayed As Single
        Dim yMWL As Single
        Dim yMWL_unstayed As Single
        Dim xFCL As Single
        Dim yFCL As Single
        Dim xFb As Single
        Dim yFb As Single
        Dim Gc As Single
        Dim Gs As Single
        Dim xFtmaint As Single
        Dim yFtmaint As Single
        Dim downloadMaint As Single
        ''' <summary>
        ''' Defaults to False in a new instance, and Clear sets it back to False in the same call
        ''' that empties OverTensioned.
        ''' </summary>
        Dim bOvertension As Boolean
        ''' <summary>
        ''' This is Nothing in a new instance. A Collection must be assigned before Clear is called,
        ''' since Clear empties it rather than creating one.
        ''' </summary>
        Dim OverTensioned As Microsoft.VisualBasic.Collection
        ''' <summary>
        ''' Starts as Nothing in a new instance, so after Clear it is in the same state as a fresh
        ''' one.
        ''' </summary>
        Dim WorkingStays As String

        ''' <summary>
        ''' Resets the numbers of this copy only. The shared Collection is emptied in place, so
        ''' every copy holding it sees it emptied too.
        ''' </summary>
        Public Sub Clear()
            ' Me here is the structure variable the call is made on. For example, after a = b and
            ' a.Clear(), the figures in a are 0 and those in b keep their values, yet
            ' b.OverTensioned.Count is also 0. Calling Clear on a structure read through a
            ' property or a function result resets only a temporary copy.
            Me.xWindOnStructure = 0
            Me.yWindOnStructure = 0
            Me.xWindOnStructureCust = 0
            Me.yWindOnStructureCust = 0
            Me.xWindOnStructureMaint = 0
            Me.yWindOnStructureMaint = 0
            Me.xPlantLoad_MWL = 0
            Me.yPlantLoad_MWL = 0
            Me.xPlantLoad_maint = 0
            Me.yPlantLoad_maint = 0
            Me.xPlantLoad_cust = 0
            Me.yPlantLoad_cust = 0
            Me.xPlantLoad = 0
            Me.yPlantLoad = 0
            Me.resultantAngle = 0
            Me.download = 0
            Me.downloadCond_MWL = 0
            Me.downloadCond_maint = 0
            Me.downloadCond_cust = 0
            Me.downloadCond = 0
            Me.StayLoad = 0
            Me.xCondLoad = 0
            Me.yCondLoad = 0
            Me.xCrossArmLoad_MWL = 0
            Me.yCrossArmLoad_MWL = 0
            Me.xCrossArmLoad = 0
            Me.yCrossArmLoad = 0
            Me.xInsulatorLoad = 0
            Me.yInsulatorLoad = 0
            Me.xDeadWtVertPole = 0
            Me.yDeadWtVertPole = 0
            Me.xDeadWtVertCond = 0
            Me.yDeadWtVertCond = 0
            Me.xBrokenCondLoad = 0
            Me.yBrokenCondLoad = 0
            Me.xMaintLoad = 0
            Me.yMaintLoad = 0
            Me.xWindSpan_MWL = 0
            Me.yWindSpan_MWL = 0
            Me.xWindSpan_Cust = 0
            Me.yWindSpan_Cust = 0
            Me.xWindSpan = 0
            Me.yWindSpan = 0
            Me.xWindSpanMaint = 0
            Me.yWindSpanMaint = 0
            Me.xFtMWL = 0
            Me.yFtMWL = 0
            Me.xFtCust = 0
            Me.yFtCust = 0
            Me.yFt = 0
            Me.xFt = 0
            Me.xMWL = 0
            Me.xMWL_unstayed = 0
            Me.yMWL = 0
            Me.yMWL_unstayed = 0
            Me.xFCL = 0
            Me.yFCL = 0
            Me.xFb = 0
            Me.yFb = 0
            Me.Gc = 0
            Me.Gs = 0
            Me.xFtmaint = 0
            Me.yFtmaint = 0
            Me.downloadMaint = 0
            Me.bOvertension = False
            ' This call comes after the numeric resets, so when OverTensioned is Nothing it raises
            ' NullReferenceException with the numbers already zeroed and WorkingStays not yet
            ' reset.
            Me.OverTensioned.Clear()
            ' vbNullString leaves WorkingStays as Nothing, not an empty string, so code reading it
            ' must allow for Nothing.
            Me.WorkingStays = vbNullString
        End Sub
    End Structure
End Module
