Option Compare Text
Imports System.Collections.ObjectModel
Imports System.Data.OleDb
Imports APICommon

''' <summary>
''' Holds module-wide model state (wind pressures, stay geometry, reduction and step settings, the
''' SRF key) and the helpers that turn stored data into loads. Conductor and structure parameters
''' come from the shared clspnwmodel databases, and ice loading is applied only when the current
''' loading matches a configured ice label. Conductor wind pressure is scaled by terrain, drag,
''' topographic and span reduction factors. Databases load on a separate STA thread, which raises
''' InitialDBLoaded when it finishes. mAPICommon is declared without New, so it must be assigned
''' before any method that uses it runs.
''' </summary>
Public Module modCommonAPI_model
    ''' <summary>
    ''' Private instance used for GetSRF and for the Loading value read by TopographicMultEX.
    ''' </summary>
    Private api As New clspnwmodel

    Public mStressStrainData As New Collection

    ''' <summary>
    ''' Result is original × TerrainFactor² × DragFactorCond × TopographicMult² × SRF. For example,
    ''' 500 with factors 1.0, 1.2, 1.1 and an SRF of 0.9 gives 500 × 1 × 1.2 × 1.21 × 0.9 = 653.4.
    ''' TensionForSection only decides whether GetSRF receives "tension" along with mSRF and the
    ''' span length.
    ''' </summary>
    Public Function ModWindPressForConductors(original As Single, Spanlen As Single, TensionForSection As Boolean) As Single
        Dim cP1 As Single

        cP1 = original * clspnwmodel.TerrainFactor ^ 2 * mAPICommon.DragFactorCond
        cP1 *= TopographicMultEX() ^ 2

        If TensionForSection Then
            cP1 *= api.GetSRF(mSRF, Spanlen, "tension", "")
        Else
            cP1 *= api.GetSRF(mSRF, Spanlen, "", "")
        End If

        ModWindPressForConductors = cP1
    End Function
    Friend Function TopographicMultEX() As Single
        Dim bIsCritImportant As Boolean = False
        ' Under Option Compare Text these comparisons ignore case, so "None" also counts as no
        ' loading. Loading is read from this module's own instance, not from mAPICommon.
        If Not api.Loading = "" AndAlso Not api.Loading = "none" Then bIsCritImportant = True
        TopographicMultEX = modTopo.TopographicMult(CurrentWindDirection, bIsCritImportant)

    End Function
    Public mSRF As String

    Public DBName As String    'name of database here

    Friend _stressstrain As Boolean

    Public mReductionTension As Short
    Public mReductionSide As Short

    Public mStep As Short
    Public mSecurityCode As String

    Public mWindPressOnPole, mWindPressOnConds As Single
    Public mSecurityOK As Boolean
    Public mFtfactor, mWnfactor, mGsfactor, mGcfactor As Single
    Public mWindPressPlant As Single
    Public mNumstays As Short

    Friend mStay1_attht As Single
    Friend mStay1_angle As Single
    Friend mStay1_dir As Single
    Friend mStayCode1 As String
    Friend mStayCode2 As String
    Friend mStay2_attht As Single
    Friend mStay2_angle As Single
    Friend mStay2_dir As Single
    Public mTemp As Single
    Friend SelectedCond As String

    Public numCircs As Short

    Public mPoleTop As Single

    Friend ThisSpanPartialIce As Single
    ''' <summary>
    ''' Any exception stops the sequence, so settings after the failing read keep their old values.
    ''' Step, pole top and terrain factors fall back to 10, 1.0 and 1.0.
    ''' </summary>
    Public Sub ReloadAndResetOptions()
        Try
            'reload options in case user just hit cancel
            mAPICommon.LoadOpts()
            clspnwmodel.ReductionTension = clspnwmodel.GetPnWOpt("sagten", "redtens")
            clspnwmodel.ReductionSide = clspnwmodel.GetPnWOpt("sagten", "redside")
            clspnwmodel.iStep = clspnwmodel.GetPnWOpt("tiploads", "step", 10)
            clspnwmodel.PoleTopFactor = clspnwmodel.GetPnWOpt("tiploads", "poletopfactor", 1.0F)
            clspnwmodel.TerrainFactor = clspnwmodel.GetPnWOpt("tiploads", "TerrainFactor", 1.0F)
            clspnwmodel.StandardTemperature = clspnwmodel.GetPnWOpt("sagten", "stdtemp")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Public Function mCondParams(sCode As String) As Structures.modStructures.CondParameters
        'give this conductor code and we'll look up the appropriate data for that
        ' and return the structure which is to be used as tStruct in other routines
        Dim tStruct As New Structures.modStructures.CondParameters

        Try

            If clspnwmodel.CondDB.Contains(sCode) Then
                tStruct = clspnwmodel.CondDB.Item(sCode)
            Else
                MsgBox("Conductor " & sCode & " not found", MsgBoxStyle.Information, "Load Conductors")
                ' Leaves without assigning a result, so the caller receives a default structure.
                Exit Function
            End If

            'no loading, or the loading is not a standard in the options structure
            If mAPICommon.Loading = "" Or LCase(mAPICommon.Loading) = "none" Or IsNothing(mAPICommon.Loading) Or Not LoadingExists() Then
                mCondParams = tStruct
                Exit Function
            End If

            ' Ice changes only Diam and Mass; every other conductor field is returned exactly as
            ' stored.
            Dim ret As (Diam As Single, Mass As Single) = IceThings.CalcIceLoading(tStruct)

            tStruct.Diam = ret.Diam
            tStruct.Mass = ret.Mass
            mCondParams = tStruct
        Catch ex As Exception
            MsgBox("Error in CondParams" & vbNewLine & ex.Message, MsgBoxStyle.Information, "Load Conductors")
            ' An error after the lookup returns the stored parameters, possibly without ice
            ' applied.
            Return tStruct
        End Try

    End Function
    ''' <summary>
    ''' Compares Loading against icelabel1 to icelabel4 under "sagten". An error while reading
    ''' options counts as a match, so ice is still applied.
    ''' </summary>
    Private Function LoadingExists() As Boolean
        Try
            For i As Short = 1 To 4
                If clspnwmodel.GetPnWOpt("sagten", "icelabel" & i.ToString, "") = mAPICommon.Loading Then Return True
            Next

            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function
    Public Function PoleParams(sCode As String) As Structures.modStructures.StructParameters
        If clspnwmodel.StructuresDB.Contains(sCode) Then
            PoleParams = clspnwmodel.StructuresDB.Item(sCode)
        Else
            MsgBox(sCode & " not found")
        End If
    End Function
    ''' <summary>
    ''' Returns True as soon as the thread starts, before loading finishes. Callers must wait for
    ''' InitialDBLoaded or CondsAreLoaded. The thread runs LoadDBsfromXML with its default flag, so
    ''' the caller's flag reaches the loader only through UsedIn. Apartment state must be set before
    ''' Start.
    ''' </summary>
    Public Function LoadDBsfromXML_first(Optional UsedInWinFormInitialFlag As Boolean = False) As Boolean
        mAPICommon.UsedIn = UsedInWinFormInitialFlag

        clsAPICommon.LoadDBThread = New Threading.Thread(AddressOf LoadDBsfromXML)

        clsAPICommon.LoadDBThread.SetApartmentState(Threading.ApartmentState.STA)
        clsAPICommon.LoadDBThread.Start()
        Return True
    End Function


    Public Event InitialDBLoaded()
    Public Function LoadDBsfromXML(Optional UsedInWinFormInitialFlag As Boolean = False) As Boolean
        'clear the flag in the static variable shared across all instances
        clsAPICommon.CondsAreLoaded = False

        ' CondsAreLoaded is set and the event raised even when this returns False. Handlers run on
        ' the loading thread.
        LoadDBsfromXML = mAPICommon.LoadDBsfromXML(UsedInWinFormInitialFlag)

        'set the flag in the static variable shared across all instances
        clsAPICommon.CondsAreLoaded = True
        RaiseEvent InitialDBLoaded()
    End Function

    Friend Sub ClearCollections()
        mAPICommon.ClearCollections()
    End Sub

    Friend Function mFormIcon() As Icon
        Try
            ' The relative path resolves against the current directory; if the file is missing,
            ' Nothing is returned.
            Return New Icon("pnw7.ico")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Friend mAPICommon As APICommon.clsAPICommon
    Friend mTerrainFactor As Single
    Friend mDragFactorPole As Single

    Friend cn2 As OleDbConnection 'connection to what is now an Excel file
    Friend SaveCalcs As Boolean
    Friend SheetName As String

    Friend mFoundationStrength As Single

End Module
