Option Compare Text
Option Explicit On

Imports Structures
Imports System.Math
Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports Structures1
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Gives outside callers access to the pole-and-wire calculations. Most wrappers pass each argument
''' through a Conv_ helper chosen by its quantity, call an m-prefixed routine, mAPICommon or modDBs,
''' and convert the answer back before returning it. Much of the state lives outside the instance,
''' in modDBs, modVariables, module fields such as modTipLoad.LoadName and the shared mAPICommon
''' object, so a property set through one model is seen by other models too. A tip-load run
''' constructs the model with a code string, which creates the databases, loads defaults and reads
''' options, then calls LoadTipData to fill Pole1 and the circuits, then CalcTipLoad to get a
''' results dictionary. The SRF, tension-table and ice features load srf.dll, tensiontable.dll or
''' ice.dll from the application folder through reflection, and nested structures hold pole geometry
''' and plant attachment settings.
''' </summary>
Public Class clspnwmodel

#Region "DB collections and tables"
    ''' <summary>
    ''' The value is held as a string in clsAPICommon, so each read parses it with CSng and each
    ''' write formats it with CStr. Both conversions follow the current culture, so a stored "15.5"
    ''' reads back as 15.5 only while the decimal separator stays the same.
    ''' </summary>
    Public Shared Property StandardTemperature As Single
        Get
            Return CSng(APICommon.clsAPICommon.StandardTemperature)
        End Get
        Set(value As Single)
            APICommon.clsAPICommon.StandardTemperature = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the live options dictionary in modVariables, not a copy. Assigning it replaces the
    ''' options for every caller, and OptDelSection takes the options file path from its
    ''' "OptionsIniPath" entry.
    ''' </summary>
    Public Shared Property CommonInfo As Dictionary(Of String, Object)
        Get
            Return modVariables.Options
        End Get
        Set(value As Dictionary(Of String, Object))
            modVariables.Options = value
        End Set
    End Property

    ''' <summary>
    ''' The properties in this region pass straight through to modDBs. A getter returns the module's
    ''' own object, and a setter replaces it for every model instance at once.
    ''' </summary>
    Public Shared Property Constructions_table As DataTable
        Get
            Return modDBs.Constructions_table
        End Get
        Set(value As DataTable)
            modDBs.Constructions_table = value
        End Set
    End Property

    Public Shared Property Soil_table As DataTable
        Get
            Return modDBs.Soil_table
        End Get
        Set(Value As DataTable)
            modDBs.Soil_table = Value
        End Set
    End Property

    Public Shared Property WireFiles As DataTable
        Get
            Return modDBs.WireFiles
        End Get
        Set(Value As DataTable)
            modDBs.WireFiles = Value
        End Set
    End Property
    Public Shared Property CondDB As Collection
        Get
            Return modDBs.CondDB
        End Get
        Set(Value As Collection)
            modDBs.CondDB = Value
        End Set
    End Property

    ''' <summary>
    ''' The conductor-code overloads of ActTensCalc, SagCalc and CalcBlowout index this collection
    ''' by conductor name.
    ''' </summary>
    Public Shared Property CondDB_orig As Collection
        Get
            Return modDBs.CondDB_orig
        End Get
        Set(Value As Collection)
            modDBs.CondDB_orig = Value
        End Set
    End Property
    ''' <summary>
    ''' There is no setter, so this table cannot be replaced through this class.
    ''' </summary>
    Public Shared ReadOnly Property CondTable_orig As DataTable
        Get
            Return modDBs.CondTable_orig
        End Get
    End Property
    Public Shared Property SpeciesDB As Collection
        Get
            Return modDBs.SpeciesDB
        End Get
        Set(Value As Collection)
            modDBs.SpeciesDB = Value
        End Set
    End Property

    Public Shared Property ConstrDB As Collection
        Get
            Return modDBs.ConstrDB
        End Get
        Set(Value As Collection)
            modDBs.ConstrDB = Value
        End Set
    End Property

    Public Shared Property PlantDB As Collection
        Get
            Return modDBs.PlantDB
        End Get
        Set(Value As Collection)
            modDBs.PlantDB = Value
        End Set
    End Property

    Public Shared Property StaysDB As Collection
        Get
            Return modDBs.StaysDB
        End Get
        Set(value As Collection)
            modDBs.StaysDB = value
        End Set
    End Property
    ''' <summary>
    ''' CalcAveDiam looks named pole types up here, while poledata0.PoleDiamAtHt reads StructuresDB;
    ''' the two are reached through different properties.
    ''' </summary>
    Public Shared Property StructuresDB_orig As Collection
        Get
            Return modDBs.StructuresDB_orig
        End Get
        Set(value As Collection)
            modDBs.StructuresDB_orig = value
        End Set
    End Property
    Public Shared Property StructuresDB As Collection
        Get
            Return modDBs.StructuresDB
        End Get
        Set(value As Collection)
            modDBs.StructuresDB = value
        End Set
    End Property
    Public Shared Property Poles_Table As DataTable
        Get
            Return modDBs.Poles_table
        End Get
        Set(value As DataTable)
            modDBs.Poles_table = value
        End Set
    End Property

#End Region
    Public Shared PolesTableExists As Boolean = False

    Public Shared OpenForms As New List(Of Object)

    Private Shared _Metric As Boolean

    ''' <summary>
    ''' Per-instance pole that LoadTipData fills and CalcTipLoad reads, so both calls must go
    ''' through the same model object and in that order.
    ''' </summary>
    Private Pole1 As PoleData

    ''' <summary>
    ''' These plant settings are shared fields, so every model instance sees the same plant
    ''' attachments at any moment.
    ''' </summary>
    Public Shared Plant As aPlant
    Public Shared PlantAttHt As Single
    Public Shared PlantDir As Single
    Public Shared Plant1Include As Boolean
    Public Shared Plant1FixedLoad As Single
    Public Shared Plant2 As aPlant
    Public Shared PlantAttHt2 As Single
    Public Shared PlantDir2 As Single
    Public Shared Plant2Include As Boolean

    Private Shared _StandardToUse As Short

    ''' <summary>
    ''' The setter also copies the value into modVariables.StandardToUseLocal so module-level
    ''' calculations use the same standard. poledata0.LeverArm reads this property and treats 4 as a
    ''' special case.
    ''' </summary>
    Public Shared Property StandardToUse() As Short
        Get
            Return _StandardToUse
        End Get
        Set(value As Short)
            _StandardToUse = value
            modVariables.StandardToUseLocal = value
        End Set
    End Property

    ''' <summary>
    ''' Set this before PnWDB, because the PnWDB setter passes the current UsedInWinformsProject
    ''' flag to LoadDBsfromXML_first. The code-string constructor resets the flag to False at its
    ''' end.
    ''' </summary>
    Public Shared Property UsedinWinForms As Boolean
        Get
            Return modVariables.UsedInWinformsProject
        End Get
        Set(value As Boolean)
            modVariables.UsedInWinformsProject = value
        End Set
    End Property
    ''' <summary>
    ''' Each instance owns its own DataTablesFunctions. TipTable, ImporttoDatabase and
    ''' AddConductorsToDB go through it.
    ''' </summary>
    Private clsDTFns As New DataTablesFunctions

    Private Shared _PnWDB As String

    ''' <summary>
    ''' Assigning a path does more than store it: the setter reloads the databases at once through
    ''' LoadDBsfromXML_first, so assigning the same value twice loads twice.
    ''' </summary>
    Public Shared Property PnWDB As String
        Get
            Return _PnWDB
        End Get
        Set(value As String)
            _PnWDB = value
            LoadDBsfromXML_first(modVariables.UsedInWinformsProject)
        End Set
    End Property

    Function CustomPolespath() As String
        Return mAPICommon.CustomPolesPath
    End Function

#Region "TipLoad Parameters"

    ''' <summary>
    ''' The properties in this region read and write module fields prefixed with m. Where a property
    ''' is Shared, or its backing field is module-level, a value set through one instance affects
    ''' the others.
    ''' </summary>
    Shared Property ReductionTension As Short
        Get
            Return mReductionTension
        End Get
        Set(value As Short)
            mReductionTension = value
        End Set
    End Property
    Shared Property ReductionSide As Short
        Get
            Return mReductionSide
        End Get
        Set(value As Short)
            mReductionSide = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns 360 instead of the stored mStep whenever clsMisc.NotaWindLoad is true for
    ''' the current LoadName, so the value read can differ from the value last set.
    ''' </summary>
    Public Shared Property iStep As Short
        Get
            If clsMisc.NotaWindLoad(LoadName) Then Return 360
            Return mStep
        End Get
        Set(Value As Short)
            mStep = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value after Conv_lbsft22pa, and the getter reverses it with
    ''' Conv_pa2lbsft2. The backing field therefore stays in the unit the internal routines use, and
    ''' a set followed by a get returns the same number apart from Single rounding. The two pressure
    ''' properties that follow work the same way.
    ''' </summary>
    Property WindPressOnPole As Single
        Get
            Return Conv_pa2lbsft2(mWindPressOnPole)
        End Get
        Set(value As Single)
            mWindPressOnPole = Conv_lbsft22pa(value)
        End Set
    End Property
    Property WindPressOnConductors As Single
        Get
            Return Conv_pa2lbsft2(mWindPressOnConds)
        End Get
        Set(value As Single)
            mWindPressOnConds = Conv_lbsft22pa(value)
        End Set
    End Property

    Property WindPressPlant As Single
        Get
            Return Conv_pa2lbsft2(mWindPressPlant)
        End Get
        Set(value As Single)
            mWindPressPlant = Conv_lbsft22pa(value)
        End Set
    End Property
    Public Shared Property PoleTopFactor As Single
        Get
            Return mPoleTop
        End Get
        Set(value As Single)
            mPoleTop = value
        End Set
    End Property
    Public Shared Property TerrainFactor As Single
        Get
            Return mTerrainFactor
        End Get
        Set(value As Single)
            mTerrainFactor = value
        End Set
    End Property
    ''' <summary>
    ''' Loading and DragFactorCond are kept in mAPICommon, so they are shared with anything else
    ''' that uses that object.
    ''' </summary>
    Public Property Loading() As String
        Get
            Return mAPICommon.Loading
        End Get
        Set(value As String)
            mAPICommon.Loading = value
        End Set
    End Property

    Property DragFactorCond() As Single
        Get
            Return mAPICommon.DragFactorCond
        End Get
        Set(value As Single)
            mAPICommon.DragFactorCond = value
        End Set
    End Property

    Property DragFactorPole0() As Single
        Get
            Return mDragFactorPole
        End Get
        Set(value As Single)
            mDragFactorPole = value
        End Set
    End Property

    Property SRF() As String
        Get
            Return mSRF
        End Get
        Set(value As String)
            mSRF = value
        End Set
    End Property

    Property PartialIce() As Single
        Get
            Return ThisSpanPartialIce
        End Get
        Set(value As Single)
            ThisSpanPartialIce = value
        End Set
    End Property
    Property Ftfactor() As Single
        Get
            Return mFtfactor
        End Get
        Set(value As Single)
            mFtfactor = value
        End Set
    End Property
    Property Wnfactor() As Single
        Get
            Return mWnfactor
        End Get
        Set(value As Single)
            mWnfactor = value
        End Set
    End Property
    Property Gcfactor() As Single
        Get
            Return mGcfactor
        End Get
        Set(value As Single)
            mGcfactor = value
        End Set
    End Property
    Property Gsfactor() As Single
        Get
            Return mGsfactor
        End Get
        Set(value As Single)
            mGsfactor = value
        End Set
    End Property

    Property StressStrainData() As Collection
        Get
            Return mStressStrainData
        End Get
        Set(value As Collection)
            mStressStrainData = value
        End Set
    End Property

    Property NumStays() As Short
        Get
            Return mNumstays
        End Get
        Set(value As Short)
            mNumstays = value
        End Set
    End Property
    Property Stay1_dir() As Single
        Get
            Return mStay1_dir
        End Get
        Set(value As Single)
            mStay1_dir = value
        End Set
    End Property
    Property Stay1_angle() As Single
        Get
            Return mStay1_angle
        End Get
        Set(value As Single)
            mStay1_angle = value
        End Set
    End Property
    ''' <summary>
    ''' Stay attachment heights follow the same pattern as the wind pressures: Conv_ft2m with its
    ''' forcing flag on the way in, and Conv_m2ft on the way out.
    ''' </summary>
    Property Stay1_attht() As Single
        Get
            Return Conv_m2ft(mStay1_attht)
        End Get
        Set(value As Single)
            mStay1_attht = Conv_ft2m(value, True)
        End Set
    End Property

    Property Stay1Code As String
        Get
            Return mStayCode1
        End Get
        Set(value As String)
            mStayCode1 = value
        End Set
    End Property

    Property Stay2_dir() As Single
        Get
            Return mStay2_dir
        End Get
        Set(value As Single)
            mStay2_dir = value
        End Set
    End Property
    Property Stay2_angle() As Single
        Get
            Return mStay2_angle
        End Get
        Set(value As Single)
            mStay2_angle = value
        End Set
    End Property
    Property Stay2_attht() As Single
        Get
            Return Conv_m2ft(mStay2_attht)
        End Get
        Set(value As Single)
            mStay2_attht = Conv_ft2m(value, True)
        End Set
    End Property

    Property Stay2Code As String
        Get
            Return mStayCode2
        End Get
        Set(value As String)
            mStayCode2 = value
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Conv_C2F of the stored value. The setter, however, looks at the
    ''' "misc"/"metric" option (default True) rather than at the Metric property. It stores the
    ''' value as given when that option is true, and runs it through Conv_F2C first otherwise.
    ''' </summary>
    Property Temp As Single
        Get
            Return Conv_C2F(mTemp)
        End Get
        Set(value As Single)
            Dim useMetric As Boolean = GetPnWOpt("misc", "metric", True)
            If useMetric Then
                mTemp = value
            Else
                mTemp = Conv_F2C(value)
            End If
        End Set
    End Property

    Property FoundationStrength() As Single
        Get
            Return mFoundationStrength
        End Get
        Set(value As Single)
            mFoundationStrength = value
        End Set
    End Property

    ''' <summary>
    ''' The setter also pushes the flag into mAPICommon.StressStrain, so the shared calculation
    ''' object follows it.
    ''' </summary>
    Shared Property StressStrain() As Boolean
        Get
            Return _stressstrain
        End Get
        Set(value As Boolean)
            _stressstrain = value
            mAPICommon.StressStrain = _stressstrain
        End Set
    End Property

    ''' <summary>
    ''' The setter mirrors the flag into MetricLocal. GravityConstant, CalcAveDiam and both
    ''' Conv_inmm2ftm functions branch on this property.
    ''' </summary>
    Public Shared Property Metric As Boolean
        Get
            Return _Metric
        End Get

        Set(value As Boolean)
            _Metric = value
            MetricLocal = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds a working model. It creates a new shared mAPICommon, records the code, then creates
    ''' the databases, loads defaults and reads options before it registers itself with mAPICommon
    ''' and reads the standard to use.
    ''' </summary>
    Public Sub New(ByVal sCode As String)


        ' The thread culture is swapped for a copy of the current one with a dd/MM/yyyy short date
        ' pattern. The swap lasts only while CreateDB, LoadDefaults and LoadOpts run, and the
        ' saved culture is put back afterwards.
        Try
            mAPICommon = New APICommon.clsAPICommon
            mSecurityCode = sCode
            'set the date format 
            Dim sNewFormat = New Globalization.CultureInfo(Globalization.CultureInfo.CurrentCulture.ToString)
            Dim currCulture As Globalization.CultureInfo
            currCulture = Threading.Thread.CurrentThread.CurrentCulture
            sNewFormat.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
            Threading.Thread.CurrentThread.CurrentCulture = sNewFormat
            '
            Dim xxx As String = Trim(Decrypt(sCode))

            Dim yyy = True
            ' mSecurityOK gates LoadTipData and CalcTipLoad. It is set before the loads and copied
            ' to mAPICommon.mSecurityOKc after options are read.
            mSecurityOK = True
            CreateDB()
            LoadDefaults()
            mAPICommon.LoadOpts()
            mAPICommon.mSecurityOKc = mSecurityOK

            Threading.Thread.CurrentThread.CurrentCulture = currCulture

            ' Registers this instance as the model mAPICommon refers back to; constructing another
            ' model with a code replaces it.
            mAPICommon.TheModel = Me
            ' This is read after LoadOpts so that the "misc"/"standard1" option (default 1)
            ' applies. Going through the property also updates StandardToUseLocal.
            StandardToUse = GetPnWOpt("misc", "standard1", 1)
            modVariables.UsedInWinformsProject = False
        Catch ex As Exception
            ' A failure anywhere above is shown in a message box titled with the calling assembly
            ' and method name instead of being thrown. The caller then holds an object that may be
            ' only partly set up.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Only makes sure the shared mAPICommon exists, reusing one left by an earlier construction.
    ''' It loads no databases, defaults or options, and it leaves mSecurityOK as it was.
    ''' </summary>
    Public Sub New()
        If mAPICommon Is Nothing Then mAPICommon = New APICommon.clsAPICommon
    End Sub

    ''' <summary>
    ''' Sets the pole drag factor to 1 and SRF to an empty string. Terrain and pole-top factors come
    ''' from the "tiploads" options, each defaulting to 1.0.
    ''' </summary>
    Private Sub LoadDefaults()
        Try
            mDragFactorPole = 1
            TerrainFactor = GetPnWOpt("tiploads", "TerrainFactor", 1.0F)
            mSRF = ""
            mPoleTop = GetPnWOpt("tiploads", "poletopfactor", 1.0F)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Every argument is passed through the Conv_ helper for its quantity, mActTensCalc runs on the
    ''' converted values, and the result comes back through Conv_kN2lbs. The final argument to
    ''' mActTensCalc is fixed at 0.0 here, while the conductor-code overload converts a
    ''' caller-supplied k.
    ''' </summary>
    Public Function ActTensCalc(ByVal StdTens As Single, ByVal MES As Single, ByVal Temperature As Single,
                             ByVal CSA As Single, ByVal ExpCoeff As Single, ByVal ModElast As Single,
                             ByVal mass As Single, ByVal diam As Single,
                             ByVal InitMass As Single,
                             ByVal WindPress As Single,
                             ByVal SpanforSRF As Single) As Single

        Return Conv_kN2lbs(mActTensCalc(Conv_lbs2kN(StdTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature),
                             Conv_in22mm2(CSA), Conv_perF2perC(ExpCoeff), Conv_psi2pa(ModElast),
                             Conv_lbsp10002kgpm(mass), Conv_in2mm(diam, True), Conv_lbsp10002kgpm(InitMass),
                             Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), 0.0))

    End Function
    ''' <summary>
    ''' Conductor properties come from the database by name instead of being passed in. k defaults
    ''' to 0 and goes through Conv_lbpft2Npm.
    ''' </summary>
    Public Function ActTensCalc(ByVal StdTens As Single, ByVal MES As Single, ByVal Temperature As Single,
                             ByVal Conductor As String,
                             ByVal WindPress As Single,
                             ByVal SpanforSRF As Single,
                             Optional ByVal k As Single = 0.0) As Single
        Return Conv_kN2lbs(mActTensCalc(Conv_lbs2kN(StdTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature),
                             Conductor, Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), Conv_lbpft2Npm(k)))
    End Function

    'the 5% version
    Public Function ActTensCalc(ByVal PerCBL As Single, PER As String, ByVal MES As Single, ByVal Temperature As Single,
                             ByVal Conductor As String,
                             ByVal WindPress As Single, ByVal SpanforSRF As Single) As Single

        ' The tension is given as a percentage of the conductor's CBL: with CBL 100 and PerCBL 20,
        ' ActualCBL is 20, which is then treated like StdTens in the other overloads. A name
        ' missing from CondDB_orig makes the Collection lookup throw, and with no Try here the
        ' exception reaches the caller. A key whose stored value is Nothing gives a default
        ' CondParameters instead.
        Dim cc = CondDB_orig(Conductor)
        Dim cp As CondParameters = If(cc Is Nothing, New CondParameters, cc)
        Dim ActualCBL As Single = cp.CBL * PerCBL / 100
        Return Conv_kN2lbs(mActTensCalc(Conv_lbs2kN(ActualCBL, True), Conv_ft2m(MES, True), Conv_F2C(Temperature),
                             Conductor, Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), 0.0))
    End Function
    Public Function HorCondLoad(ByVal SpanforSRF As Single,
                                             ByVal Conductor As String,
                                             ByVal WindPress As Single) As Single

        Return Conv_kN2lbs(mHorCondLoad(Conv_ft2m(SpanforSRF, True), Conductor, Conv_lbsft22pa(WindPress)))
    End Function

    ''' <summary>
    ''' Returns 9.80665 when Metric is on and 32.174 otherwise; SagCalc multiplies conductor mass by
    ''' it to get a load per unit length.
    ''' </summary>
    Private ReadOnly Property GravityConstant As Single
        Get
            If Metric Then Return 9.80665
            Return 32.174
        End Get
    End Property
    Public Function SagCalc(ByVal ActTens As Single,
                        ByVal CondLoad As Single,
                        ByVal Span As Single,
                        ByVal VertDiff As Single) As Single
        Return Conv_m2ft(mSagCalc(Conv_lbs2kN(ActTens, True), Conv_lbpft2Npm(CondLoad), Conv_ft2m(Span, True), Conv_ft2m(VertDiff, True)))
    End Function
    Public Function SagCalc(ByVal ActTens As Single,
                        ByVal Cond As String,
                        ByVal Span As Single,
                        ByVal VertDiff As Single) As Single

        Try
            Dim cc = CondDB_orig(Cond)
            Dim cp As CondParameters = If(cc Is Nothing, New CondParameters, cc)
            Dim CondLoad As Single
            ' Turns the stored mass into a load. For example, a metric mass of 1.5 gives 1.5 ×
            ' 9.80665 ≈ 14.71, and an imperial mass of 50 gives 50 × 32.174 / 1000 = 1.6087 after
            ' the division below. The load overload then does the unit conversions.
            CondLoad = cp.Mass * GravityConstant
            If Not Metric Then CondLoad /= 1000 ' it's in PlfpsG
            ' convert from lb/10000 ft
            Return SagCalc(ActTens, CondLoad, Span, VertDiff)
        Catch ex As Exception
            ' Any failure, including a conductor name not found in CondDB_orig, is shown in a
            ' message box and the sag is returned as 0.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Uses the same conversions as the load overload of SagCalc for sag, load, span and vertical
    ''' difference, and returns the result through Conv_kN2lbs.
    ''' </summary>
    Public Function TensCalc(ByVal Sag As Single,
                            ByVal CondLoad As Single,
                            ByVal Span As Single,
                            ByVal VertDiff As Single) As Single
        Return Conv_kN2lbs(mTensCalc(Conv_ft2m(Sag, True), Conv_lbpft2Npm(CondLoad), Conv_ft2m(Span, True), Conv_ft2m(VertDiff, True)))
    End Function

    Public Function CondLoad(ByVal Cond As String, ByVal WindPress As Single,
                            ByVal SpanforSRF As Single,
                            Optional ByVal k As Single = 0.0) As Single
        ' The result is assigned to the function name, so this is also the return value.
        CondLoad = Conv_Npm2lbpft(mCondLoad(Cond, Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), Conv_lbpft2Npm(k)))
    End Function

    Public Function CalcBlowout(ByVal Vertical As Single,
                                     ByVal Span As Single,
                                     ByVal Temperature As Single,
                                     ByVal CondTension As Single,
                                     ByVal MES As Single,
                                     ByVal Conductor As String,
                                     ByVal BlowWindPress As Single) As Single
        ' Inputs are converted to the units mBlowout uses, and the blowout distance is converted
        ' back with Conv_m2ft.
        Return Conv_m2ft(mBlowout(Conv_ft2m(Vertical, True), Conv_ft2m(Span, True), Conv_F2C(Temperature),
                                      Conv_lbs2kN(CondTension, True), Conv_ft2m(MES, True), Conductor, Conv_lbsft22pa(BlowWindPress)))
    End Function

    Public Function CalcBlowout(ByVal Vertical As Single,
                                     ByVal Span As Single,
                                     ByVal Temperature As Single,
                                     ByVal PerCBL As Single,
                                     ByVal MES As Single,
                                     ByVal Conductor As String,
                                     ByVal BlowWindPress As Single,
                                     ByVal UsePerCBL As Boolean) As Single


        Dim cc = CondDB_orig(Conductor)
        Dim cp As CondParameters = If(cc Is Nothing, New CondParameters, cc)
        ' Works out the tension as a percentage of CBL, as in the percentage overload of
        ' ActTensCalc; a CBL of 80 with PerCBL 25 gives 20.
        Dim ActualCBL As Single = cp.CBL * PerCBL / 100
        Return Conv_m2ft(mBlowout(Conv_ft2m(Vertical, True), Conv_ft2m(Span, True), Conv_F2C(Temperature),
                                      Conv_lbs2kN(ActualCBL, True), Conv_ft2m(MES, True), Conductor, Conv_lbsft22pa(BlowWindPress)))
    End Function

    Public Function CalcUplift(ByVal Span As Single, ByVal Vertical As Single, ByVal Sag As Single, ByVal ActTens As Single,
                               ByVal CondMass As Single) As (TotalUplift As Single, StayUplift As Single)
        ' Unlike the other wrappers, the tuple from mAPICommon.CalcUplift is returned as it comes,
        ' with no conversion applied to either member.
        Return mAPICommon.CalcUplift(Conv_ft2m(Span, True), Conv_ft2m(Vertical, True), Conv_ft2m(Sag, True),
                                  Conv_lbs2kN(ActTens, True), Conv_lbsp10002kgpm(CondMass))
    End Function

    Public Function Sag2Time(ByVal sSag As Single, ByVal Num As Short) As Single
        ' Both arguments go to mSag2Time unconverted.
        Return mSag2Time(sSag, Num)
    End Function
    Public Function StdTensCalc(ByVal ActTens As Single,
                                   ByVal MES As Single, ByVal Temperature As Single,
                                   ByVal CSA As Single, ByVal ExpCoeff As Single, ByVal ModElast As Single, ByVal Mass As Single,
                                   ByVal InitMass As Single, ByVal CBL As Single, ByVal Diam As Single) As Single
        ' Explicit-property overload: every conductor property is passed in and converted,
        ' including CBL, which goes through Conv_lbs2kN like the tensions.
        Return Conv_kN2lbs(mStdTensCalc(Conv_lbs2kN(ActTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature),
                                       Conv_in22mm2(CSA), Conv_perF2perC(ExpCoeff), Conv_psi2pa(ModElast), Conv_lbsp10002kgpm(Mass),
                                       Conv_lbsp10002kgpm(InitMass), Conv_lbs2kN(CBL, True), Conv_in2mm(Diam, True)))
    End Function

    Public Function StdTensCalc(ByVal ActTens As Single,
                                   ByVal MES As Single, ByVal Temperature As Single, ByVal Conductor As String) As Single
        ' Conductor-code overload: the same calculation, with the conductor properties looked up
        ' by name.
        Return Conv_kN2lbs(mStdTensCalc(Conv_lbs2kN(ActTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature), Conductor))
    End Function

    Public Function SagFromMeas(ByVal Pole1Ht As Single, ByVal Pole2Ht As Single, ByVal DistP1 As Single,
                                ByVal InSpan As Single, ByVal Span As Single, ByVal GndOffset As Single) As Single
        ' Converts all six lengths with Conv_ft2m, and returns the sag through Conv_m2ft.
        Return Conv_m2ft(mSagFromMeas(Conv_ft2m(Pole1Ht, True), Conv_ft2m(Pole2Ht, True), Conv_ft2m(DistP1, True),
                                      Conv_ft2m(InSpan, True), Conv_ft2m(Span, True), Conv_ft2m(GndOffset, True)))
    End Function

    Public Function SagFromMeas(ByVal Pole1Ht As Single, ByVal Pole2Ht As Single, ByVal MidSpan As Single, ByVal Span As Single) As Single
        ' Shorter form for a measurement taken at mid-span; the same conversions apply.
        Return Conv_m2ft(mSagFromMeas(Conv_ft2m(Pole1Ht, True), Conv_ft2m(Pole2Ht, True), Conv_ft2m(MidSpan, True), Conv_ft2m(Span, True)))
    End Function

    Public Sub LoadTipData(ByVal aPole As PoleData, ByVal collCcts As Collection)

        Try
            If mSecurityOK Then
                ' The database is cleared first, and the circuits and pole are then loaded from
                ' scratch. The whole call does nothing when mSecurityOK is False.
                ClearDB()

                ' The circuit count comes from the "rowcount" key of the circuits collection. If
                ' that key is missing, the lookup throws, and the catch below shows the message.
                numCircs = collCcts.Item("rowcount")
                LoadinCCTS(collCcts)
                ' Hands Pole1 and the supplied pole to mAPICommon.LoadUpPoleData, which is what
                ' CalcTipLoad later works from.
                mAPICommon.LoadUpPoleData(Pole1, aPole)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "LoadTipData")
        End Try
    End Sub

    Public Function CalcTipLoad(Optional _DebugFilename As String = "",
                                Optional ByVal loadname As String = "") As Dictionary(Of String, Object)

        Dim res As New Dictionary(Of String, Object)
        ' When mSecurityOK is False, the result is never assigned, so the function returns Nothing
        ' rather than the empty dictionary.
        If mSecurityOK Then
            Try
                ' Resets the shared results of the previous run, then records the load name in
                ' modTipLoad before any calculation reads it.
                InitialiseTiploadCalc()
                modTipLoad.LoadName = loadname

                ' These three calls run in this order on Pole1. CalcWorstMWL returns the
                ' per-direction array sss, and the dictionary below reads module-level results
                ' such as xWorstMWL, MWLangle and faceWorst after they have run.
                CalcWnExceptOnPole(Pole1)
                CalcFt_MWL(Pole1)
                ' The debug filename has invalid characters stripped before use; an empty string
                ' stays empty.
                Dim filename1 As String = ValidateFilename(_DebugFilename)
                Dim sss = CalcWorstMWL(Pole1, filename1)

                With res

                    ' The load is the magnitude of the worst x and y components, converted and
                    ' rounded to 2 places: components of 3 and 4 give 5 before conversion.
                    .Add("load", Round(Conv_kN2lbs(Sqrt(xWorstMWL ^ 2 + yWorstMWL ^ 2)), 2))
                    .Add("direction", MWLangle)
                    .Add("stayloads", MWLStayLoads)
                    .Add("effectivestaydirn", EffectiveStay)
                    .Add("vert", Round(Conv_kN2lbs(MWLVert), 2))
                    .Add("worst-face", Round(Conv_kN2lbs(faceWorst), 2))
                    .Add("worst-side", Round(Conv_kN2lbs(sideWorst), 2))
                    .Add("array", sss)
                    .Add("worst dir", MWLworstCase_WindDir)
                    .Add("worst-tip-on-face", Round(Conv_kN2lbs(faceWorstLoad), 2))
                    .Add("worst-tip-on-side", Round(Conv_kN2lbs(sideWorstLoad), 2))
                    .Add("worst-tip-on-face-windangle", faceWorstLoad_windangle)
                    .Add("worst-tip-on-side-windangle", sideWorstLoad_windangle)
                    ' The "overlimit" key is added only when the worst wind direction's entry
                    ' reports over-tension, so callers should check ContainsKey before reading it.
                    If sss(MWLworstCase_WindDir).bOvertension Then
                        .Add("overlimit", sss(MWLworstCase_WindDir).OverTensioned)
                    End If
                    .Add("xarmloads", XarmLoads)
                    .Add("worst load unstayed", Round(Conv_kN2lbs(MWLunstayed), 2))
                    .Add("worst load unstayed dir", MWLunstayedDir)
                End With
                CalcTipLoad = res
            Catch ex As Exception
                ' A failure anywhere in the calculation returns Nothing without a message.
                CalcTipLoad = Nothing
            End Try
        End If

    End Function
    ''' <summary>
    ''' Clears the cross-arm loads and over-tension count, sets EffectiveStay to -1.0, clears the
    ''' current wind direction and the pseudo-stay flag, and resets mAPICommon.bNoWindLoad. All of
    ''' this must happen before a new set of wind-direction calculations.
    ''' </summary>
    Private Shared Sub InitialiseTiploadCalc()
        XarmLoads.Clear() 'clear it at start of wind direction calcs
        OvertensionCount = 0
        EffectiveStay = -1.0
        mAPICommon.bNoWindLoad = False
        CurrentWindDirection = Nothing
        UsingApseudoStay.Used = False
    End Sub

    ''' <summary>
    ''' Removes every character that is invalid in a file name or a path: "run:1?.txt" becomes
    ''' "run1.txt". On an exception, the function exits and returns Nothing.
    ''' </summary>
    Private Function ValidateFilename(filename1 As String) As String
        Try
            Dim invalidChars As String = New String(Path.GetInvalidFileNameChars()) & New String(Path.GetInvalidPathChars())
            Dim invalidRegStr As New Regex(String.Format("[{0}]", Regex.Escape(invalidChars)))
            Dim result As String = invalidRegStr.Replace(filename1, "")
            Return result
        Catch
            Exit Function
        End Try
    End Function

    Public Function TipTable() As DataTable
        ' Returns a copy, so changes made by the caller do not reach the table held by clsDTFns.
        Return clsDTFns.TipTable.Copy
    End Function
    Public Function CalcAveDiam(ByVal Length As Single, Optional ByVal PoleType As String = "") As Single
        ' With no pole type, the diameter is estimated from the "poles"/"defpolediam" option, a
        ' percentage of length. At the default 2.5, a metric length of 10 gives 0.025 × 10 × 1000
        ' = 250, rounded to whole units, and an imperial length of 40 gives 0.025 × 40 × 12 =
        ' 12.0, rounded to 1 place.
        If PoleType.Length = 0 Then
            Dim DrivenDiam As Single = (GetPnWOpt("poles", "defpolediam", "2.5") / 100)
            'Key is length in m or ft, driven diam in % of length, BUTT in mm or in"
            Dim BUTT As Single = DrivenDiam * Length

            If Metric Then
                BUTT *= 1000.0
                Return Round(BUTT, 0)
            End If

            BUTT *= 12
            Return Round(BUTT, 1)
        Else
            ' Contains is checked first, so an unknown type returns 0 rather than making the
            ' Collection lookup throw. A key stored with Nothing gives a default PoleData's
            ' AveDiam.
            If StructuresDB_orig.Contains(PoleType) Then
                Dim aPole = StructuresDB_orig(PoleType)
                Dim d1 As PoleData = If(aPole Is Nothing, New PoleData, aPole)
                Return d1.AveDiam
            Else
                Return 0
            End If

        End If
    End Function
    Public Shared Function RRA(ByVal l1 As Single, ByVal l2 As Single) As Single
        ' The shared RRA and the instance ReturnResultAngle both hand the two loads straight to
        ' mReturnResultAngle.
        Return mReturnResultAngle(l1, l2)
    End Function
    Function ReturnResultAngle(ByVal Load1 As Single, ByVal Load2 As Single) As Single
        Return mReturnResultAngle(Load1, Load2)
    End Function

    Function WindUnits() As String
        ' Any option value other than "ms", including the default "pa", gives "Pa".
        Dim den As String = GetPnWOpt("sagten", "windunits", "pa")
        If den = "ms" Then 'NB changed to ms as "m/s" saved as Ini with slashes
            Return "m/s"
        End If
        Return "Pa"
    End Function

    ''' <summary>
    ''' This overload is shared, so it can be called without a model instance. Every conductor
    ''' property is converted on the way in, and the tension is returned through Conv_kN2lbs.
    ''' </summary>
    Public Shared Function StrTensfromSag(ByVal Sag As Single,
                                      ByVal Temperature As Single,
                                      ByVal Span As Single,
                                      ByVal Mass As Single,
                                      ByVal InitMass As Single,
                                      ByVal CSA As Single,
                                      ByVal ExpCoeff As Single,
                                      ByVal ModElast As Single,
                                      ByVal CBL As Single,
                                      ByVal Diam As Single,
                                      ByVal MES As Single,
                                      ByVal VertDiff As Single) As Single
        Return Conv_kN2lbs(mStrTensfromSag(Conv_ft2m(Sag, True), Conv_F2C(Temperature), Conv_ft2m(Span, True),
                                      Conv_lbsp10002kgpm(Mass), Conv_lbsp10002kgpm(InitMass), Conv_in22mm2(CSA),
                                      Conv_perF2perC(ExpCoeff), Conv_psi2pa(ModElast), Conv_lbs2kN(CBL, True),
                                      Conv_in2mm(Diam, True), Conv_ft2m(MES, True), Conv_ft2m(VertDiff, True)))
    End Function

    Public Shared Function StrTensfromSag(ByVal Sag As Single,
                                      ByVal Temperature As Single,
                                      ByVal Span As Single,
                                      ByVal Conductor As String,
                                      ByVal MES As Single,
                                      ByVal VertDiff As Single) As Single
        ' Conductor-code overload: the tension is computed from the conductor's stored properties
        ' and then converted back.
        Dim tens As Single = mStrTensfromSag(Conv_ft2m(Sag, True), Conv_F2C(Temperature), Conv_ft2m(Span, True),
                                       Conductor, Conv_ft2m(MES, True), Conv_ft2m(VertDiff, True))
        Return Conv_kN2lbs(tens)

    End Function

    Public Function CalcCatConst(ByVal Sag As Single,
                            ByVal VertDiff As Single,
                            ByVal Span As Single) As Single
        ' Converts the three lengths in and the constant out with the length helpers.
        Return Conv_m2ft(mCalcCatConst(Conv_ft2m(Sag, True), Conv_ft2m(VertDiff, True), Conv_ft2m(Span, True)))

    End Function
    Public Function CalcCondLen(ByVal CatConst As Single,
                            ByVal Span As Single,
                            ByVal Vertdiff As Single) As Single
        ' Takes the constant from CalcCatConst, in the same units, and returns the conductor
        ' length through Conv_m2ft.
        Return Conv_m2ft(mCalcCondLen(Conv_ft2m(CatConst, True), Conv_ft2m(Span, True), Conv_ft2m(Vertdiff, True)))
    End Function

    Public Function GetCondParams(ByVal cond As String) As CondParameters
        ' Returns the conductor's parameters exactly as mCondParams gives them, with no unit
        ' conversion.
        Return mCondParams(cond)
    End Function

    Public Sub ImporttoDatabase(ByVal aFile As String)

        clsDTFns.mImporttoDatabase(aFile)
    End Sub

    ''' <summary>
    ''' Returns whatever Short count or status mAddConductorsToDB produces for the array of
    ''' collections.
    ''' </summary>
    Public Function AddConductorsToDB(ByVal aColl() As Collection) As Short
        Return clsDTFns.mAddConductorsToDB(aColl)
    End Function
    Public Function AddPole2DB(aDict As Dictionary(Of String, String), Permanent As Boolean, Optional StrengthGroup As Short = 0) As Boolean

        'adds or updates a pole to structuresDB or poles table
        Dim res As Boolean = mAPICommon.mAddPole2DB(aDict, Permanent, StrengthGroup)
        ' After a permanent add or update, the in-memory collections are cleared and reloaded from
        ' XML so they match what was stored. A non-permanent change leaves them as they are.
        If Permanent Then
            ClearCollections()
            LoadDBsfromXML(False)
        Else
        End If
        Return res

    End Function

    Public Function WorkingSetList() As List(Of String)
        Return mAPICommon.mWorkingSetList
    End Function
    Public Function AddPoleTypeIfNotThere(dr As DataRow) As Boolean
        Return mAPICommon.AddPoleTypeIfNotThere(dr)
    End Function

#Region "Add on DLLs"

    ''' <summary>
    ''' These per-instance fields are scratch space that each SRF call overwrites.
    ''' </summary>
    Private dllpath As String
    Private tt() As Type
    Private clsname As String


#Region "SRF"

    Public Function GetSRF_list()

        'this does not work with .net core if we include the (.net) SRF dll as a
        'project dependency in VS
        dllpath = My.Application.Info.DirectoryPath + "\" + "srf.dll"
        Dim srf As Object
        Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(dllpath)
        tt = Assem.GetTypes ' load the assembly
        Dim mt As Type ' holder for the class type
        ' get the class name of the type we seek
        For Each mt In tt
            If InStr(mt.FullName, "clsSRF", vbTextCompare) > 0 Then
                clsname = mt.FullName
                Exit For
            End If
        Next
        'get the class type 
        Dim t As System.Type = Assem.GetType(clsname)
        ' create the class type into an object 
        Dim r As Object
        r = Activator.CreateInstance(t)
        'Call the method and return the result as an array of strings
        srf = DirectCast(t.GetMethod("GetSRFlist").Invoke(r, Nothing), Array)
        Return srf

    End Function
    Public Function GetSRF(reg As String, spanLen As Single, Optional spare As String = "", Optional spare2 As String = "") As Single

        Try
            Dim sr As Single
            ' Loads srf.dll again on each call and finds the class the same way as GetSRF_list.
            ' The arguments are passed to getSRF in the order reg, spanLen, spare, spare2, and
            ' GetMethod matches the method name with its exact case.
            dllpath = My.Application.Info.DirectoryPath + "\" + "srf.dll"
            Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(dllpath)
            tt = Assem.GetTypes ' load the assembly
            Dim mt As Type ' holder for the class type
            ' get the class name of the type we seek
            For Each mt In tt
                If InStr(mt.FullName, "clsSRF", vbTextCompare) > 0 Then
                    clsname = mt.FullName
                    Exit For
                End If
            Next
            'get the class type 
            Dim t As System.Type = Assem.GetType(clsname)
            ' create the class type into an object 
            Dim r As Object
            r = Activator.CreateInstance(t)
            'Call the method 
            sr = DirectCast(t.GetMethod("getSRF").Invoke(r, New Object() {reg, spanLen, spare, spare2}), Single)
            Return sr
        Catch ex As Exception
            ' The error is shown and then rethrown, so the caller still has to handle it.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        End Try

    End Function
    Public Function GetSRFOptionsString() As String
        Try
            Dim s As String
            dllpath = My.Application.Info.DirectoryPath + "\" + "srf.dll"
            Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(dllpath)
            tt = Assem.GetTypes ' load the assembly
            Dim mt As Type ' holder for the class type
            ' get the class name of the type we seek
            For Each mt In tt
                If InStr(mt.FullName, "clsSRF", vbTextCompare) > 0 Then
                    clsname = mt.FullName
                    Exit For
                End If
            Next
            'get the class type 
            Dim t As System.Type = Assem.GetType(clsname)
            ' create the class type into an object 
            Dim r As Object
            r = Activator.CreateInstance(t)
            'Call the method 
            s = DirectCast(t.GetMethod("OptionsString").Invoke(r, Nothing), String)
            Return s
        Catch ex As FileNotFoundException
            Return ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return ""
        End Try

    End Function

#End Region
#Region "tension calcs"
    ''' <summary>
    ''' kN2TableEX is the shared form and kN2Table the instance form; both go to _kN2Table.
    ''' </summary>
    Shared Function kN2TableEX(valu As Single, Cond As String) As String
        Return _kN2Table(valu, Cond)
    End Function
    Public Function kN2Table(valu As Single, Cond As String) As String
        Return _kN2Table(valu, Cond)
    End Function

    ''' <summary>
    ''' Loads tensiontable.dll on each call, picks the first type whose FullName contains
    ''' "tensiontable", ignoring case, and invokes its kN2Table with the value and conductor. On
    ''' failure, it shows a message and returns Nothing.
    ''' </summary>
    Private Shared Function _kN2Table(valu As Single, Cond As String) As String
        Try
            Dim s1 As String = ""
            Dim tableTypes() As Type
            Dim tablePath As String = My.Application.Info.DirectoryPath + "\" + "tensiontable.dll"
            Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(tablePath)
            tableTypes = Assem.GetTypes ' load the assembly
            Dim mt As Type ' holder for the class type
            ' get the class name of the type we seek
            For Each mt In tableTypes
                If InStr(mt.FullName, "tensiontable", vbTextCompare) > 0 Then
                    s1 = mt.FullName
                    Exit For
                End If
            Next
            'get the class type 
            Dim t As System.Type = Assem.GetType(s1)
            ' create the class type into an object 
            Dim r As Object
            r = Activator.CreateInstance(t)
            Dim s As Object
            s = DirectCast(t.GetMethod("kN2Table").Invoke(r, New Object() {valu, Cond}), String)
            Return s.ToString
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Converts in the other direction through Table2kN. On failure, it shows a message and returns
    ''' 0.
    ''' </summary>
    Shared Function TabletokN(valu As String, Cond As String) As Single
        Try
            Dim s1 As String = ""
            Dim tableTypes() As Type
            Dim tablePath As String = My.Application.Info.DirectoryPath + "\" + "tensiontable.dll"
            Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(tablePath)
            tableTypes = Assem.GetTypes ' load the assembly
            Dim mt As Type ' holder for the class type
            ' get the class name of the type we seek
            For Each mt In tableTypes
                If InStr(mt.FullName, "tensiontable", vbTextCompare) > 0 Then
                    s1 = mt.FullName
                    Exit For
                End If
            Next
            'get the class type 
            Dim t As System.Type = Assem.GetType(s1)
            ' create the class type into an object 
            Dim r As Object
            r = Activator.CreateInstance(t)
            Dim s As Object
            s = DirectCast(t.GetMethod("Table2kN").Invoke(r, New Object() {valu, Cond}), Single)
            Return CSng(s)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function
    ''' <summary>
    ''' Asks the tension table's Valid method about the value. On failure, it shows a message and
    ''' returns False.
    ''' </summary>
    Public Function TableValid(valu As String) As Boolean
        Dim s1 As String
        Try
            Dim tableTypes() As Type
            Dim tablePath As String = My.Application.Info.DirectoryPath + "\" + "tensiontable.dll"
            Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(tablePath)
            tableTypes = Assem.GetTypes ' load the assembly
            Dim mt As Type ' holder for the class type
            ' get the class name of the type we seek
            For Each mt In tableTypes
                If InStr(mt.FullName, "tensiontable", vbTextCompare) > 0 Then
                    s1 = mt.FullName
                    Exit For
                End If
            Next
            'get the class type 
            Dim t As System.Type = Assem.GetType(s1)
            ' create the class type into an object 
            Dim r As Object
            r = Activator.CreateInstance(t)
            Dim s As Object
            s = DirectCast(t.GetMethod("Valid").Invoke(r, New Object() {valu}), Boolean)
            Return CBool(s)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function
    ''' <summary>
    ''' Calls the tension table's OnStart with the supplied value. The inner Catch discards load and
    ''' call failures, so a missing tensiontable.dll passes without a message.
    ''' </summary>
    Public Sub LoadTensionTableAtStart(valu As Object)
        Dim s1 As String
        Try
            Try
                Dim tableTypes() As Type
                Dim tablePath As String = My.Application.Info.DirectoryPath + "\" + "tensiontable.dll"
                Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(tablePath)
                tableTypes = Assem.GetTypes ' load the assembly
                Dim mt As Type ' holder for the class type
                ' get the class name of the type we seek
                For Each mt In tableTypes
                    If InStr(mt.FullName, "tensiontable", vbTextCompare) > 0 Then
                        s1 = mt.FullName
                        Exit For
                    End If
                Next
                'get the class type 
                Dim t As System.Type = Assem.GetType(s1)
                ' create the class type into an object 
                Dim r As Object
                r = Activator.CreateInstance(t)
                t.GetMethod("OnStart").Invoke(r, New Object() {valu})
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
#End Region

#End Region

#Region "Conversion of units functions used in PnW.xla"

    ''' <summary>
    ''' The wrappers in this region expose the Conv_ helpers to outside callers. Where a Forced
    ''' argument is True, True is passed on to the helper; otherwise the helper's own default
    ''' applies.
    ''' </summary>
    Public Function Convin2mm(ByVal what As Single) As Single
        Return Conv_in2mm(what, True)
    End Function
    Public Function Convlbft32kgm3(ByVal what As Single) As Single
        Return Conv_lbpft32kgpm3(what)
    End Function
    Public Function Convft2m(ByVal what As Single) As Single
        Return Conv_ft2m(what, True)
    End Function
    ''' <summary>
    ''' Rounds the converted length to DecPlaces, 3 by default. If Conv_m2ft gives 3.28084, the
    ''' default returns 3.281.
    ''' </summary>
    Public Function Convm2ft(ByVal what As Single, Optional ByVal DecPlaces As Short = 3) As Single
        Return Round(Conv_m2ft(what), DecPlaces)
    End Function
    Public Function Convlb10002kgm(ByVal what As Single) As Single
        Return Conv_lbsp10002kgpm(what)
    End Function
    Public Function Convkgpm2lbp1000(ByVal what As Single, Optional Forced As Boolean = False) As Single
        If Forced Then
            Return Conv_kgpm2lbsp1000(what, True)
        Else
            Return Conv_kgpm2lbsp1000(what)
        End If
    End Function
    Public Function Convmm2in(ByVal what As Single, Optional Forced As Boolean = False) As Single
        If Forced Then
            Return Conv_mm2in(what, True)
        Else
            Return Conv_mm2in(what)
        End If
    End Function
    Public Function Convin22mm2(ByVal what As Single) As Single
        Return Conv_in22mm2(what)
    End Function
    ''' <summary>
    ''' Any error is shown in a message box, and the function then returns 0.
    ''' </summary>
    Public Function Convmm22in2(ByVal what As Single, Optional Forced As Boolean = False) As Single
        Try
            If Forced Then
                Return Conv_mm22in2(what, True)
            End If
            Return Conv_mm22in2(what)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function
    Public Function ConvperF2perC(ByVal what As Single) As Single
        Return Conv_perF2perC(what)
    End Function
    Public Function ConvperC2perF(ByVal what As Single, Optional Forced As Boolean = False) As Single
        If Forced Then
            Return Conv_perC2perF(what, True)
        Else
            Return Conv_perC2perF(what)
        End If
    End Function
    Public Function Convpsi2pa(ByVal what As Single) As Single
        Return Conv_psi2pa(what)
    End Function
    Public Function Convpa2psi(ByVal what As Single, Optional Forced As Boolean = False) As Single
        If Forced Then
            Return Conv_pa2psi(what, True)
        Else
            Return Conv_pa2psi(what)
        End If
    End Function
    Public Function Convlbsp10002kgpm(ByVal what As Single) As Single
        Return Conv_lbsp10002kgpm(what)
    End Function
    Public Function Convlbs2kN(ByVal what As Single) As Single
        Return Conv_lbs2kN(what, True)
    End Function
    Public Function ConvkN2lbs(ByVal what As Single, Optional Forced As Boolean = False) As Single
        If Forced Then
            Return Conv_kN2lbs(what, True)
        End If
        Return Conv_kN2lbs(what)
    End Function


    ''' <summary>
    ''' Turns millimetres or inches into metres or feet, depending on Metric: 250 gives 0.25 when
    ''' metric, and 12 gives 1 otherwise.
    ''' </summary>
    Public Function Conv_inmm2ftm(what As Single) As Single

        If Metric Then Return what / 1000

        Return what / 12

    End Function


    Public Function CalcMES(ByVal SpanLens() As Single) As Single
        ' The instance CalcMES and the shared CalcMES_ both pass the span array to
        ' mAPICommon.mCalcMES.
        Return mAPICommon.mCalcMES(SpanLens)

    End Function
    Public Shared Function CalcMES_(ByVal SpanLens() As Single) As Single
        Return mAPICommon.mCalcMES(SpanLens)
    End Function

    ''' <summary>
    ''' to get the icon used in the class forms
    ''' </summary>
    ''' <returns>callers application icon </returns>
    ''' <remarks></remarks>
    Public Function FormIcon()
        Return mFormIcon()

    End Function

#End Region

    Public Overloads Function GetVolNumber(Drv As String) As Object
        ' A new clsMisc is created on each call to do the lookup.
        Dim aMisc As New clsMisc
        Return aMisc.GetVolNumber(Drv)
    End Function


#Region "options"

    Sub LoadOpts()
        mAPICommon.LoadOpts()
    End Sub
    Public Function GetDatasetFromSource() As DataSet
        Return mAPICommon.GetDatasetFromSource
    End Function
    Public Sub OptDelSection(sect As String)
        ' Reads the whole options file as JSON from the path in CommonInfo("OptionsIniPath"). The
        ' section is set to null rather than removed, so its key stays, and the file is then
        ' rewritten in full.
        Dim fn As String = CommonInfo("OptionsIniPath")
        Dim j As String
        Dim sr As New StreamReader(fn)
        j = sr.ReadToEnd()
        sr.Close()

        Dim jss As New JavaScriptSerializer
        Dim obj As Object = jss.DeserializeObject(j)

        obj(sect) = Nothing 'replace section with empty
        Dim s = jss.Serialize(obj)

        Dim sw As New StreamWriter(fn, False)
        sw.Write(s)
        sw.Close()
    End Sub
    Public Overloads Shared Function GetPnWOpt(sect As String, key As String) As Object
        ' Uses "0" as the default when none is given. The result is an Object, so callers coerce
        ' it to the type they need.
        Return GetPnWOpt(sect, key, "0")
    End Function

    Public Overloads Shared Function GetPnWOpt(sect As String, key As String, Def As Object) As Object
        Return mAPICommon.GetPnWOptEX(sect, key, Def)
    End Function

    Public Overloads Shared Function SetPnWOpt(sect As String, key As String, value As String) As Boolean
        ' Writes go through IniAccess.SetPnWOptEX, while reads go through mAPICommon.GetPnWOptEX.
        Return IniAccess.SetPnWOptEX(sect, key, value)
    End Function

    Function GetVal(o As Object) As Single
        Return mAPICommon.GetVal(o)
    End Function

#End Region

#Region "Ice"
    Function IceList() As List(Of String)
        Try
            ' With the external ice DLL, the list comes from the LoadingList method of the first
            ' type in ice.dll whose FullName contains "IceLoading.IceLoading".
            If IceThings.UseExternalIceDLL Then

                Dim s1 As String = ""
                Dim l As New List(Of String)
                Dim iceTypes() As Type
                Dim icePath As String = My.Application.Info.DirectoryPath + "\" + "ice.dll"
                Dim Assem As Reflection.Assembly = Reflection.Assembly.LoadFile(icePath)
                iceTypes = Assem.GetTypes ' load the assembly
                Dim mt As Type ' holder for the class type
                ' get the class name of the type we seek
                For Each mt In iceTypes
                    If InStr(mt.FullName, "IceLoading.IceLoading", vbTextCompare) > 0 Then
                        s1 = mt.FullName
                        Exit For
                    End If
                Next
                'get the class type 
                Dim t As System.Type = Assem.GetType(s1)
                ' create the class type into an object 
                Dim r As Object
                r = Activator.CreateInstance(t)
                l = DirectCast(t.GetMethod("LoadingList").Invoke(r, New Object() {}), List(Of String))
                IceList = l
            Else


                Dim s As String
                Dim l As New List(Of String)
                Dim i As Short
                ' Otherwise, the "sagten" options icelabel1 to icelabel4 are read, and empty
                ' labels are skipped: if only labels 1 and 3 are set, the list has two entries. An
                ' error shows a message and the function returns Nothing.
                For i = 1 To 4
                    s = GetPnWOpt("sagten", "icelabel" & i.ToString, "")
                    If s.Length > 0 Then l.Add(s)
                Next
                IceList = l
            End If
        Catch ex As Exception
            MsgBox("error in IceList" & vbCrLf & ex.Message)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Holds one pole's geometry, with the lever arm and the diameter at a given height derived
    ''' from it.
    ''' </summary>
    Public Structure poledata0
        Dim ID As String
#Region "htAG"

        Private _htAG1 As Single

        ''' <summary>
        ''' HtAG and TipHt read the same field, so the tip height is always the height above ground.
        ''' </summary>
        Public Property HtAG As Single
            Get
                Return _htAG1
            End Get
            Set(value As Single)
                _htAG1 = value
            End Set
        End Property

        ReadOnly Property TipHt As Single
            Get
                Return _htAG1
            End Get
        End Property
#End Region
        Dim Length As Single
        Dim Sinking As Single
        Dim AveDiam As Single

        Dim Type As String
        Dim Orient As Single
        Dim WidthSideAve As Single
        Dim WidthFaceAve As Single
        Dim Round As Boolean
        Dim Flex As Single
        Dim _Class As String
        Dim GndDiam As Single

        ReadOnly Property LeverArm() As Single
            Get
                ' Under standard 4, the lever arm is 0.3 shorter. With HtAG 10 and Flex 0.2, the
                ' result is 9.9 under standard 4 and 10.2 otherwise, rounded to 2 places.
                If StandardToUse = 4 Then
                    Return Math.Round(HtAG + Flex - 0.3, 2)
                End If
                Return Math.Round(HtAG + Flex, 2)
            End Get
        End Property
        Function PoleDiamAtHt(Ht As Single) As Single
            Try
                Dim answer As Single
                ' An empty or "User defined" type uses AveDiam converted by Conv_inmm2ftm. Other
                ' types are tapered linearly from butt to tip over TipHt: butt 300, tip 200, Ht 5
                ' and TipHt 10 give 0.3 − 0.1 × 0.5 = 0.25.
                Select Case Type
                    Case "", "User defined"
                        answer = Conv_inmm2ftm(AveDiam) 'Diam IN is Round(AveDiam / 25.4, 2)
                    Case Else
                        Dim p = StructuresDB(Type)
                        Dim ps As StructParameters = If(p Is Nothing, New StructParameters, p)
                        answer = ps.diamButtLong / 1000 - (((ps.diamButtLong - ps.diamTipLong) / 1000) * (Ht / TipHt))
                End Select
                Return Math.Round(answer, 3)
            Catch ex As Exception
                ' A failure, such as an unknown type that makes the StructuresDB lookup throw, is
                ' shown in a message box and returns 0.
                MsgBox(ex.Message, MsgBoxStyle.Information, "Diameter @ ht")
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' The outer Conv_inmm2ftm is an instance method, and a nested structure has no outer
        ''' instance to call it through, so the structure keeps its own copy. Metric is shared, so
        ''' it can be read here.
        ''' </summary>
        Private Function Conv_inmm2ftm(ByVal what As Single) As Single
            If Metric Then Return what / 1000
            Return what / 12
        End Function

    End Structure


    ''' <summary>
    ''' Holds one plant attachment on a pole: its code, whether it is included, and its attachment
    ''' height and direction.
    ''' </summary>
    Public Structure PlantonPole
        Dim Code As String
        Dim Include As Boolean
        Dim AttHt As Single
        Dim Dir As Single
    End Structure


End Class
