Option Compare Text
Imports System.Web.Script.Serialization
Imports BririRex.clsBririRex
Imports System.Globalization
Imports Structures.modDBs
Imports Structures.modVariables
Imports Structures.modStructures
Imports PnWModel.modFns
''' <summary>
''' Public facade over the calculation routines: most methods take values in the units their names
''' suggest (feet, pounds, inches, °F, psi), pass each through a Conv_ helper, call the matching
''' m-prefixed routine or an mAPICommon routine, and pass the result back through the opposite-named
''' Conv_ helper. The shared properties hold no storage of their own but forward to
''' Structures.modDBs and Structures.modVariables, so every instance and any code using those
''' modules see the same tables. Construct with the string argument so that defaults, options and
''' mAPICommon.TheModel are set up before any calculation.
''' </summary>
Public Class clsBririRex
    'Demo API for Poles 'n' Wires
    'Uses the Poles'n'Wires access file
    'Structures and options are preloaded
    Private Pole1 As Structures.modStructures.PoleData
    ''' <summary>
    ''' Read by GravityConstant, SagCalc by conductor name, CalcAveDiam, Conv_inmm2ftm and the
    ''' private conversion in PoleData0 to choose between mm/m and inch/ft results; being Shared,
    ''' one setting applies to every instance.
    ''' </summary>
    Public Shared Metric As Boolean
    Public Shared PlantAttHt, PlantDir As Single 'Used to pass an elevation and direction to the Plant before adding
    Public Shared Plant As aPlant
    Public Shared Plant1Include As Boolean 'Include or exclude
    Public Shared Plant1FixedLoad As Single 'allows setting of a preset plant load
    Public Shared PlantAttHt2, PlantDir2 As Single 'Used to pass an elevation and direction to the Plant before adding
    Public Shared Plant2 As aPlant
    Public Shared Plant2Include As Boolean 'Include or exclude
    ''' <summary>
    ''' Written by GetSRF_list, GetSRF and GetSRFOptionsString with the full name of the matched
    ''' type; if a later search finds no match, the name from the earlier call is kept and used for
    ''' GetType.
    ''' </summary>
    Private clsname As String
    ''' <summary>
    ''' kN2Table, TabletokN, TableValid and LoadTensionTableAtStart declare a local dllpath that
    ''' hides this field, so only the three SRF methods write it.
    ''' </summary>
    Private dllpath As String
    ''' <summary>
    ''' The value is kept as a string in clsAPICommon, so the getter's CSng parses it in the
    ''' thread's current culture and throws InvalidCastException if it is not numeric; the setter's
    ''' CStr formats with that same culture.
    ''' </summary>
    Public Shared Property StandardTemperature As Single
        Get
            Return CSng(APICommon.clsAPICommon.StandardTemperature)
        End Get
        Set(value As Single)
            APICommon.clsAPICommon.StandardTemperature = CStr(value)
        End Set
    End Property
    Public Shared PolesTableExists As Boolean = False
    ''' <summary>
    ''' Pass-through to Structures.modDBs.Constructions_table; like the other shared table and
    ''' collection properties here, setting it replaces the module's reference for all code rather
    ''' than a value held by this class.
    ''' </summary>
    Public Shared Property Constructions_table As DataTable
        Get
            Return Structures.modDBs.Constructions_table
        End Get
        Set(value As DataTable)
            Structures.modDBs.Constructions_table = value
        End Set
    End Property
    Public Shared Property Soil_table As DataTable
        Get
            Return Structures.modDBs.Soil_table
        End Get
        Set(value As DataTable)
            Structures.modDBs.Soil_table = value
        End Set
    End Property
    Public Shared Property WireFiles As DataTable
        Get
            Return Structures.modDBs.WireFiles
        End Get
        Set(value As DataTable)
            Structures.modDBs.WireFiles = value
        End Set
    End Property
    ''' <summary>
    ''' CondDB is the working set; the PerCBL overloads of ActTensCalc and CalcBlowout, and SagCalc
    ''' by conductor name, read CondDB_orig instead, so a conductor left out of the working set is
    ''' still usable there as long as CondDB_orig holds it.
    ''' </summary>
    Public Shared Property CondDB As Collection 'new working ccts list, as selected by Working Ccts form
        Get
            Return Structures.modDBs.CondDB
        End Get
        Set(value As Collection)
            Structures.modDBs.CondDB = value
        End Set
    End Property
    ''' <summary>
    ''' Item on a Collection throws ArgumentException for a key it lacks, so the methods that look
    ''' conductors up here fail for names not present in this collection.
    ''' </summary>
    Public Shared Property CondDB_orig As Collection 'original ccts list from ccts.json
        Get
            Return Structures.modDBs.CondDB_orig
        End Get
        Set(value As Collection)
            Structures.modDBs.CondDB_orig = value
        End Set
    End Property
    Public Shared Property SpeciesDB As Collection
        Get
            Return Structures.modDBs.SpeciesDB
        End Get
        Set(value As Collection)
            Structures.modDBs.SpeciesDB = value
        End Set
    End Property
    Public Shared Property ConstrDB As Collection
        Get
            Return Structures.modDBs.ConstrDB
        End Get
        Set(value As Collection)
            Structures.modDBs.ConstrDB = value
        End Set
    End Property
    Public Shared Property PlantDB As Collection
        Get
            Return Structures.modDBs.PlantDB
        End Get
        Set(value As Collection)
            Structures.modDBs.PlantDB = value
        End Set
    End Property
    Public Shared Property StaysDB As Collection
        Get
            Return Structures.modDBs.StaysDB
        End Get
        Set(value As Collection)
            Structures.modDBs.StaysDB = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only as a property, but the returned Collection can still be changed through its own
    ''' Add and Remove; PoleData0.PoleDiamAtHt looks pole types up here, while CalcAveDiam uses
    ''' StructuresDB_orig.
    ''' </summary>
    Public Shared ReadOnly Property StructuresDB As Collection
        Get
            Return Structures.modDBs.StructuresDB
        End Get
    End Property
    Public Shared Property Poles_Table As DataTable
        Get
            Return Structures.modDBs.Poles_table
        End Get
        Set(value As DataTable)
            Structures.modDBs.Poles_table = value
        End Set
    End Property
    ''' <summary>
    ''' Shared, so pPnWDB set on any instance changes the path seen by all of them.
    ''' </summary>
    Public Shared PnWDB As String 'Path to pnwdb
#Region "Common API variables"
    Public Property pPnWDB As String 'poles_n_wires.mdb Access file
        Get
            Return PnWDB
        End Get
        Set(value As String)
            PnWDB = value
        End Set
    End Property

    ''' <summary>
    ''' Most properties from here to FoundationStrength store values unconverted; the wind
    ''' pressures, stay attachment heights and Temp convert on the way in and out, GravityConstant
    ''' is computed, and StressStrain also updates mAPICommon.
    ''' </summary>
    Public Property ReductionTension As Short
        Get
            Return mReductionTension
        End Get
        Set(value As Short)
            mReductionTension = value
        End Set
    End Property
    Public Property ReductionSide As Short
        Get
            Return mReductionSide
        End Get
        Set(value As Short)
            mReductionSide = value
        End Set
    End Property
    Public Property iStep As Short
        Get
            Return mStep
        End Get
        Set(value As Short)
            mStep = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value after Conv_lbsft22pa and the getter applies Conv_pa2lbsft2, so
    ''' callers read and write in the unit of the property's name while mWindPressOnPole holds the
    ''' converted figure; the two pressures below follow the same pattern.
    ''' </summary>
    Public Property WindPressOnPole As Single
        Get
            Return Conv_pa2lbsft2(mWindPressOnPole)
        End Get
        Set(value As Single)
            mWindPressOnPole = Conv_lbsft22pa(value)
        End Set
    End Property
    Public Property WindPressOnConductors As Single
        Get
            Return Conv_pa2lbsft2(mWindPressOnConds)
        End Get
        Set(value As Single)
            mWindPressOnConds = Conv_lbsft22pa(value)
        End Set
    End Property
    Public Property WindPressPlant As Single
        Get
            Return Conv_pa2lbsft2(mWindPressPlant)
        End Get
        Set(value As Single)
            mWindPressPlant = Conv_lbsft22pa(value)
        End Set
    End Property
    Public Property PoleTopFactor As Single
        Get
            Return mPoleTop
        End Get
        Set(value As Single)
            mPoleTop = value
        End Set
    End Property
    Public Property TerrainFactor As Single
        Get
            Return mTerrainFactor
        End Get
        Set(value As Single)
            mTerrainFactor = value
        End Set
    End Property
    Public Property DragFactorCond As Single
        Get
            Return mDragFactorCond
        End Get
        Set(value As Single)
            mDragFactorCond = value
        End Set
    End Property
    Public Property DragFactorPole As Single
        Get
            Return mDragFactorPole
        End Get
        Set(value As Single)
            mDragFactorPole = value
        End Set
    End Property
    ''' <summary>
    ''' LoadDefaults sets this to an empty string; GetSRF takes its region as an argument and does
    ''' not read this value.
    ''' </summary>
    Public Property SRF As String
        Get
            Return mSRF
        End Get
        Set(value As String)
            mSRF = value
        End Set
    End Property
    Public Property Loading As String
        Get
            Return mLoading
        End Get
        Set(value As String)
            mLoading = value
        End Set
    End Property
    Public Property PartialIce As Single
        Get
            Return ThisSpanPartialIce
        End Get
        Set(value As Single)
            ThisSpanPartialIce = value
        End Set
    End Property
    ''' <summary>
    ''' Standard gravity, 9.80665 m/s² when Metric and 32.174 ft/s² otherwise; SagCalc by conductor
    ''' name multiplies the conductor mass by it to get a load per length.
    ''' </summary>
    Public ReadOnly Property GravityConstant As Single 'read-only in API 
        Get
            If Metric Then

                Return 9.80665F
            Else
                Return 32.174F
            End If
        End Get
    End Property
    Public Property Ftfactor As Single
        Get
            Return mFtfactor
        End Get
        Set(value As Single)
            mFtfactor = value
        End Set
    End Property
    Public Property Wnfactor As Single
        Get
            Return mWnfactor
        End Get
        Set(value As Single)
            mWnfactor = value
        End Set
    End Property
    Public Property Gcfactor As Single
        Get
            Return mGcfactor
        End Get
        Set(value As Single)
            mGcfactor = value
        End Set
    End Property
    Public Property Gsfactor As Single
        Get
            Return mGsfactor
        End Get
        Set(value As Single)
            mGsfactor = value
        End Set
    End Property
    Public Property StressStrainData As Collection
        Get
            Return mStressStrainData
        End Get
        Set(value As Collection)
            mStressStrainData = value
        End Set
    End Property
    ''' <summary>
    ''' The setter keeps _stressStrain and mAPICommon.StressStrain equal; the getter reads only
    ''' _stressStrain, so a value written straight to mAPICommon is not seen here.
    ''' </summary>
    Public Shared Property StressStrain As Boolean
        Get
            Return _stressStrain
        End Get
        Set(ByVal value As Boolean)
            _stressStrain = value
            mAPICommon.StressStrain = _stressStrain
        End Set
    End Property
    Private Shared _stressStrain As Boolean
    Public Property NumStays As Short
        Get
            Return mNumstays
        End Get
        Set(value As Short)
            mNumstays = value
        End Set
    End Property
    Public Property Stay1_dir As Single
        Get
            Return mStay1_dir
        End Get
        Set(value As Single)
            mStay1_dir = value
        End Set
    End Property
    Public Property Stay1_angle As Single
        Get
            Return mStay1_angle
        End Get
        Set(value As Single)
            mStay1_angle = value
        End Set
    End Property
    ''' <summary>
    ''' Stored through Conv_ft2m(value, True) and returned through Conv_m2ft, the same pattern
    ''' Stay2_attht uses.
    ''' </summary>
    Public Property Stay1_attht As Single
        Get
            Return Conv_m2ft(mStay1_attht)
        End Get
        Set(value As Single)
            mStay1_attht = Conv_ft2m(value, True)
        End Set
    End Property
    Public Property Stay1Wire As String
        Get
            Return mStayWire1
        End Get
        Set(value As String)
            mStayWire1 = value
        End Set
    End Property
    Public Property Stay2_dir As Single
        Get
            Return mStay2_dir
        End Get
        Set(value As Single)
            mStay2_dir = value
        End Set
    End Property
    Public Property Stay2_angle As Single
        Get
            Return mStay2_angle
        End Get
        Set(value As Single)
            mStay2_angle = value
        End Set
    End Property
    Public Property Stay2_attht As Single
        Get
            Return Conv_m2ft(mStay2_attht)
        End Get
        Set(value As Single)
            mStay2_attht = Conv_ft2m(value, True)
        End Set
    End Property
    Public Property Stay2Wire As String
        Get
            Return mStayWire2
        End Get
        Set(value As String)
            mStayWire2 = value
        End Set
    End Property
    ''' <summary>
    ''' Stored through Conv_F2C and read back through Conv_C2F.
    ''' </summary>
    Public Property Temp As Single
        Get
            Return Conv_C2F(mTemp)
        End Get
        Set(value As Single)
            If Not CBool(GetPnWOpt("misc", "metric", True)) Then
                mTemp = Conv_F2C(value)
            Else
                mTemp = Conv_F2C(value)
            End If
        End Set
    End Property
    Public Property FoundationStrength As Single
        Get
            Return mFoundationStrength
        End Get
        Set(value As Single)
            mFoundationStrength = value
        End Set
    End Property
    ''' <summary>
    ''' Shared backing for the standard number; New(sCode) loads it from option misc/standard1,
    ''' passing 1 as the default.
    ''' </summary>
    Public Shared Property StandardToUse As Short
        Get
            Return _StandardToUse
        End Get
        Set(value As Short)
            _StandardToUse = value
        End Set
    End Property
    Private Shared _StandardToUse As Short
    ''' <summary>
    ''' Forwards to Structures.modVariables.Options. OptDelSection and SetPnWOpt0 take their file
    ''' paths from it under the keys OptionsIniPath and polesnwiresinipath; a missing key throws
    ''' KeyNotFoundException from the Dictionary indexer.
    ''' </summary>
    Public Shared Property CommonInfo As Dictionary(Of String, Object)
        Get
            Return Structures.modVariables.Options
        End Get
        Set(value As Dictionary(Of String, Object))
            Structures.modVariables.Options = value
        End Set
    End Property
#End Region
#Region "Common methods"
    ''' <summary>
    ''' Order matters: the thread culture is switched to a copy with dd/MM/yyyy short dates,
    ''' CreateDB and LoadDefaults run under it, and only then is the caller's culture restored.
    ''' After that XarmLoadsCreate runs, this instance becomes mAPICommon.TheModel and StandardToUse
    ''' is read. LoadTipData and CalcTipLoad check mSecurityOK, which this constructor sets to True.
    ''' </summary>
    Sub New(sCode As String)
        mSecurityCode = sCode
        Dim _cc As CultureInfo
        ' A new CultureInfo built from the current culture's name is writable, whereas
        ' CurrentCulture itself may be read-only, so the date pattern can be changed without
        ' touching the original kept in _cc.
        Dim c As New CultureInfo(CultureInfo.CurrentCulture.ToString)
        _cc = CultureInfo.CurrentCulture
        c.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
        System.Threading.Thread.CurrentThread.CurrentCulture = c
        Dim sC As String = Trim(Decrypt(sCode))

        mSecurityOK = True 'xcheck security OK
        CreateDB()
        LoadDefaults()
        ' Restores the culture saved in _cc, so only CreateDB and LoadDefaults run with the
        ' dd/MM/yyyy pattern.
        System.Threading.Thread.CurrentThread.CurrentCulture = _cc
        CommonDataTables.XarmLoadsCreate()
        ' Each New(sCode) overwrites TheModel, so mAPICommon refers to the most recently
        ' constructed instance.
        mAPICommon.TheModel = Me
        ' GetPnWOpt returns Object; the assignment to the Short property converts it late-bound,
        ' so a non-numeric option value throws here.
        StandardToUse = GetPnWOpt("misc", "standard1", 1) 'will use 1 by default
    End Sub

    ''' <summary>
    ''' Does none of the setup in New(sCode): no culture switch, database creation, defaults,
    ''' TheModel registration or StandardToUse load.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new clsAPICommon on each call and delegates to its LoadOpts; the object itself is
    ''' not kept.
    ''' </summary>
    Public Sub LoadOpts()
        Dim API1 As APICommon.clsAPICommon = New APICommon.clsAPICommon
        API1.LoadOpts()
    End Sub

    ''' <summary>
    ''' Options come back as Object with string defaults such as "1" and are converted to Single by
    ''' the property setters; SRF is blanked rather than read from options.
    ''' </summary>
    Private Sub LoadDefaults()
        DragFactorPole = 1
        DragFactorCond = 1
        TerrainFactor = GetPnWOpt("tiploads", "TerrainFactor", "1")
        SRF = "" 'to ensure no SRF (setting not stored as yet)
        PoleTopFactor = GetPnWOpt("tiploads", "poletopfactor", "1")
    End Sub

    ''' <summary>
    ''' The converted InitMass is passed to mActTensCalc before diam, the reverse of their order in
    ''' this method's parameter list, so callers keep this signature's order while the routine gets
    ''' its own.
    ''' </summary>
    Public Function ActTensCalc(StdTens As Single, MES As Single, Temperature As Single, CSA As Single, ExpCoeff As Single, ModElast As Single, mass As Single, diam As Single, InitMass As Single, WindPress As Single, SpanforSRF As Single) As Single
        Return Conv_kN2lbs(mActTensCalc(Conv_lbs2kN(StdTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature), Conv_in22mm2(CSA), Conv_perF2perC(ExpCoeff), Conv_psi2pa(ModElast), Conv_lbsp10002kgpm(mass), Conv_lbsp10002kgpm(InitMass), Conv_in2mm(diam, True), Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), 0))
    End Function

    ''' <summary>
    ''' Only the conductor name is passed, not its properties; the optional k is converted with
    ''' Conv_lbpft2Npm and is 0 when omitted.
    ''' </summary>
    Public Function ActTensCalc(StdTens As Single, MES As Single, Temperature As Single, Conductor As String, WindPress As Single, SpanforSRF As Single, Optional ByVal k As Single = 0) As Single
        Return Conv_kN2lbs(mActTensCalc(Conv_lbs2kN(StdTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature), Conductor, Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), Conv_lbpft2Npm(k)))
    End Function

    ''' <summary>
    ''' Looks the conductor up in CondDB_orig (an unknown name throws ArgumentException) and takes
    ''' PerCBL percent of its CBL as the standard tension: CBL 20000 with PerCBL 25 gives 5000,
    ''' which then goes through Conv_lbs2kN. The local named CBL holds that tension, not the
    ''' breaking load.
    ''' </summary>
    Public Function ActTensCalc(PerCBL As Single, PER As String, MES As Single, Temperature As Single, Conductor As String, WindPress As Single, SpanforSRF As Single) As Single
        Dim CBL As Single
        Dim cond As CondParameters = CType(CondDB_orig.Item(Conductor), CondParameters)
        CBL = cond.CBL * PerCBL / 100
        Return Conv_kN2lbs(mActTensCalc(Conv_lbs2kN(CBL, True), Conv_ft2m(MES, True), Conv_F2C(Temperature), Conductor, Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), 0))

    End Function

    ''' <summary>
    ''' Horizontal load for a named conductor at the given wind pressure and span, returned through
    ''' Conv_kN2lbs.
    ''' </summary>
    Public Function HorCondLoad(SpanforSRF As Single, Conductor As String, WindPress As Single) As Single
        Return Conv_kN2lbs(mHorCondLoad(Conv_ft2m(SpanforSRF, True), Conductor, Conv_lbsft22pa(WindPress)))
    End Function

    ''' <summary>
    ''' All four inputs are converted before mSagCalc and the sag comes back through Conv_m2ft;
    ''' TensCalc below maps sag back to tension with the same conversions.
    ''' </summary>
    Public Function SagCalc(ActTens As Single, CondLoad As Single, Span As Single, VertDiff As Single) As Single
        Return Conv_m2ft(mSagCalc(Conv_lbs2kN(ActTens, True), Conv_lbpft2Npm(CondLoad), Conv_ft2m(Span, True), Conv_ft2m(VertDiff, True)))
    End Function

    ''' <summary>
    ''' Builds the load per length from the conductor's Mass times GravityConstant; when not Metric
    ''' it is also divided by 1000, so Mass 500 gives 500 × 32.174 / 1000 = 16.087. That value goes
    ''' to the other overload, which applies Conv_lbpft2Npm to it.
    ''' </summary>
    Public Function SagCalc(ActTens As Single, Cond As String, Span As Single, VertDiff As Single) As Single
        Dim w As Single
        Dim CondX As CondParameters = CType(CondDB_orig(Cond), CondParameters)
        w = CondX.Mass * GravityConstant
        If Not Metric Then w = w / 1000
        Return SagCalc(ActTens, w, Span, VertDiff)
    End Function

    ''' <summary>
    ''' Inverse of SagCalc: takes a sag and returns the tension, converted back through Conv_kN2lbs.
    ''' </summary>
    Public Function TensCalc(Sag As Single, CondLoad As Single, Span As Single, VertDiff As Single) As Single
        Return Conv_kN2lbs(mTensCalc(Conv_ft2m(Sag, True), Conv_lbpft2Npm(CondLoad), Conv_ft2m(Span, True), Conv_ft2m(VertDiff, True)))
    End Function

    ''' <summary>
    ''' Returns the load per length converted with Conv_Npm2lbpft; k defaults to 0 and is converted
    ''' like a load per length before mCondLoad.
    ''' </summary>
    Public Function CondLoad(Cond As String, WindPress As Single, SpanforSRF As Single, Optional ByVal k As Single = 0) As Single
        Return Conv_Npm2lbpft(mCondLoad(Cond, Conv_lbsft22pa(WindPress), Conv_ft2m(SpanforSRF, True), Conv_lbpft2Npm(k)))
    End Function

    ''' <summary>
    ''' Blowout from a given standard tension; the distance comes back through Conv_m2ft.
    ''' </summary>
    Public Function CalcBlowout(Vertical As Single, Span As Single, Temperature As Single, StdTens As Single, MES As Single, Conductor As String, BlowWindPress As Single) As Single
        Return Conv_m2ft(mBlowout(Conv_ft2m(Vertical, True), Conv_ft2m(Span, True), Conv_F2C(Temperature), Conv_lbs2kN(StdTens, True), Conv_ft2m(MES, True), Conductor, Conv_lbsft22pa(BlowWindPress)))
    End Function

    ''' <summary>
    ''' Same as the overload above except the tension is PerCBL percent of the conductor's CBL in
    ''' CondDB_orig, so CBL 10000 and 15 gives 1500. The Boolean gives this overload a signature
    ''' distinct from the one above, whose seven parameters have the same types.
    ''' </summary>
    Public Function CalcBlowout(Vertical As Single, Span As Single, Temperature As Single, PerCBL As Single, MES As Single, Conductor As String, BlowWindPress As Single, UsePerCBL As Boolean) As Single
        Dim CBL As Single
        Dim cond As CondParameters = CType(CondDB_orig.Item(Conductor), CondParameters)
        CBL = cond.CBL * PerCBL / 100
        Return Conv_m2ft(mBlowout(Conv_ft2m(Vertical, True), Conv_ft2m(Span, True), Conv_F2C(Temperature), Conv_lbs2kN(CBL, True), Conv_ft2m(MES, True), Conductor, Conv_lbsft22pa(BlowWindPress)))
    End Function

    ''' <summary>
    ''' Inputs are converted, but the returned tuple of maxUplift and maxDownforce is passed on
    ''' exactly as mAPICommon.CalcUplift gives it, with no conversion back.
    ''' </summary>
    Public Function CalcUplift(Span As Single, Vertical As Single, Sag As Single, ActTens As Single, CondMass As Single) As (maxUplift As Single, maxDownforce As Single)
        Return mAPICommon.CalcUplift(Conv_ft2m(Span, True), Conv_ft2m(Vertical, True), Conv_ft2m(Sag, True), Conv_lbs2kN(ActTens, True), Conv_lbsp10002kgpm(CondMass))
    End Function

    ''' <summary>
    ''' Both arguments go to mSag2Time unconverted.
    ''' </summary>
    Public Function Sag2Time(sSag As Single, Num As Short) As Single
        Return mSag2Time(sSag, Num)
    End Function

    ''' <summary>
    ''' Every input, CBL included, is converted before mStdTensCalc, and the standard tension
    ''' returns through Conv_kN2lbs.
    ''' </summary>
    Public Function StdTensCalc(ActTens As Single, MES As Single, Temperature As Single, CSA As Single, ExpCoeff As Single, ModElast As Single, Mass As Single, InitMass As Single, CBL As Single, Diam As Single) As Single
        Return Conv_kN2lbs(mStdTensCalc(Conv_lbs2kN(ActTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature), Conv_in22mm2(CSA), Conv_perF2perC(ExpCoeff), Conv_psi2pa(ModElast), Conv_lbsp10002kgpm(Mass), Conv_lbsp10002kgpm(InitMass), Conv_lbs2kN(CBL, True), Conv_in2mm(Diam, True)))
    End Function

    Public Function StdTensCalc(ActTens As Single, MES As Single, Temperature As Single, Conductor As String) As Single
        Return Conv_kN2lbs(mStdTensCalc(Conv_lbs2kN(ActTens, True), Conv_ft2m(MES, True), Conv_F2C(Temperature), Conductor))
    End Function

    ''' <summary>
    ''' All six lengths are converted with Conv_ft2m before mSagFromMeas, and the sag returns
    ''' through Conv_m2ft.
    ''' </summary>
    Public Function SagFromMeas(Pole1Ht As Single, Pole2Ht As Single, DistP1 As Single, InSpan As Single, Span As Single, GndOffset As Single) As Single
        Return Conv_m2ft(mSagFromMeas(Conv_ft2m(Pole1Ht, True), Conv_ft2m(Pole2Ht, True), Conv_ft2m(DistP1, True), Conv_ft2m(InSpan, True), Conv_ft2m(Span, True), Conv_ft2m(GndOffset, True)))
    End Function

    ''' <summary>
    ''' Four-argument form with a MidSpan reading; it calls the four-argument mSagFromMeas, not the
    ''' six-argument one.
    ''' </summary>
    Public Function SagFromMeas(Pole1Ht As Single, Pole2Ht As Single, MidSpan As Single, Span As Single) As Single
        Return Conv_m2ft(mSagFromMeas(Conv_ft2m(Pole1Ht, True), Conv_ft2m(Pole2Ht, True), Conv_ft2m(MidSpan, True), Conv_ft2m(Span, True)))
    End Function

    ''' <summary>
    ''' Fills the state CalcTipLoad works on, Pole1 included: clears the database, takes the circuit
    ''' count from the collection's "rowcount" key, loads the circuits and copies aPole into Pole1.
    ''' Nothing happens when mSecurityOK is False; an exception, such as a missing "rowcount" key,
    ''' is shown in a message box and loading stops at that step.
    ''' </summary>
    Public Sub LoadTipData(aPole As Structures.modStructures.PoleData, collCcts As Collection)
        Try
            If Not mSecurityOK Then Exit Sub
            ClearDB()
            numCircs = collCcts("rowcount")
            LoadinCCTS(collCcts)
            mAPICommon.LoadUpPoleData(Pole1, aPole)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "LoadTipData")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the worst-case search on Pole1 and packs the results into a dictionary, or returns
    ''' Nothing when mSecurityOK is False or any step throws. "load" is the magnitude of the x and y
    ''' worst loads: 3 and 4 give √(9 + 16) = 5 before Conv_kN2lbs and rounding to two decimals.
    ''' "overlimit" is present only when the worst direction is flagged bOvertension, so callers
    ''' must test for the key.
    ''' </summary>
    Public Function CalcTipLoad(Optional ByVal outf As String = "", Optional ByVal loadname As String = "") As Dictionary(Of String, Object)
        Dim options As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        If Not mSecurityOK Then Return Nothing
        Try
            ' Cleared before the run so entries from an earlier call are not mixed into the
            ' "xarmloads" result.
            CommonDataTables.XarmLoads.Clear()
            ' Reset for the same reason, so the stays message below reflects only this run.
            InvalidStayConfiguration = ""
            ' CalcWn_MWL and CalcFt_MWL run on Pole1 before CalcWorstMWL; the shared values left
            ' behind (xWorstMWL, MWLangle, faceWorst and others) are read when filling the
            ' dictionary.
            CalcWn_MWL(Pole1)
            CalcFt_MWL(Pole1)
            Dim r As CommonDataTables.loadsByWindAngle() = CalcWorstMWL(Pole1, outf, loadname)
            With options
                .Add("load", Math.Round(Conv_kN2lbs(Math.Sqrt(Math.Pow(xWorstMWL, 2) + Math.Pow(yWorstMWL, 2))), 2))
                .Add("direction", MWLangle)
                .Add("stayloads", MWLStayLoads)
                .Add("vert", Math.Round(Conv_kN2lbs(MWLVert), 2))
                .Add("worst-face", Math.Round(Conv_kN2lbs(faceWorst), 2))
                .Add("worst-side", Math.Round(Conv_kN2lbs(sideWorst), 2))
                .Add("array", r)
                .Add("worst dir", MWLworstDir)
                .Add("worst-tip-on-face", Math.Round(Conv_kN2lbs(faceWorstLoad), 2))
                .Add("worst-tip-on-side", Math.Round(Conv_kN2lbs(sideWorstLoad), 2))
                .Add("worst-tip-on-face-windangle", faceWorstLoad_windangle)
                .Add("worst-tip-on-side-windangle", sideWorstLoad_windangle)
                ' MWLworstDir also serves as the index into the array returned by CalcWorstMWL.
                If r(MWLworstDir).bOvertension Then .Add("overlimit", r(MWLworstDir).OverTensioned)
                .Add("xarmloads", CommonDataTables.XarmLoads)
            End With
            ' The warning is shown after the dictionary is complete and the flag is then cleared,
            ' so the next call starts without it.
            If InvalidStayConfiguration <> "" Then
                MsgBox("Stay configuration is potentially ineffective." & vbCrLf & "You may need to adjust stay positions." & vbCrLf & "Load case: " & InvalidStayConfiguration, MsgBoxStyle.Information, "Stays")
                InvalidStayConfiguration = ""
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return options
    End Function

    ''' <summary>
    ''' DataTable.Copy duplicates structure and rows, so callers can change the returned table
    ''' without touching CommonDataTables.TipTable.
    ''' </summary>
    Public Function TipTable() As DataTable
        'returns datatable
        Return CommonDataTables.TipTable.Copy
    End Function

    ''' <summary>
    ''' With no PoleType, option poles/defpolediam (default "2.5") is a percentage of Length: 2.5
    ''' and Length 12 with Metric give 0.025 × 12 = 0.3, returned as 300; Length 40 without Metric
    ''' gives 1.0, returned as 12.0. A type found in StructuresDB_orig returns its AveDiam
    ''' unconverted; an unknown name returns 0.
    ''' </summary>
    Public Function CalcAveDiam(Length As Single, Optional PoleType As String = "") As Single
        'Estimates pole diam from length
        'Returns diam in mm if metric, in inches if standard
        Dim diam As Single
        ' PoleType passed explicitly as Nothing makes .Length throw NullReferenceException; only
        ' the omitted default gives the empty-string path.
        If PoleType.Length = 0 Then
            Dim PoleDefFac As Single = GetPnWOpt("poles", "defpolediam", "2.5") / 100
            diam = PoleDefFac * Length
            If Metric Then
                Return Math.Round(diam * 1000, 0)
            Else
                Return Math.Round(diam * 12, 1)
            End If
        Else
            If StructuresDB_orig.Contains(PoleType) Then
                Dim pole As PoleData = CType(StructuresDB_orig.Item(PoleType), PoleData)
                Return pole.AveDiam
            Else
                Return 0
            End If
        End If
    End Function

    Public Function ReturnResultAngle(Load1 As Single, Load2 As Single) As Single
        Return mReturnResultAngle(Load1, Load2)
    End Function

    ''' <summary>
    ''' Option Compare Text makes this comparison case-insensitive, so "MS" also gives "m/s"; every
    ''' other value, the default "pa" included, gives "Pa".
    ''' </summary>
    Public Function WU() As String
        Dim sWU As String = CStr(GetPnWOpt("sagten", "windunits", "pa"))
        If sWU = "ms" Then
            Return "m/s"
        Else
            Return "Pa"
        End If
    End Function

    ''' <summary>
    ''' Full-parameter form: every conductor property is supplied and converted, and the tension
    ''' returns through Conv_kN2lbs.
    ''' </summary>
    Public Function StrTensfromSag(Sag As Single, Temperature As Single, Span As Single, Mass As Single, InitMass As Single, CSA As Single, ExpCoeff As Single, ModElast As Single, CBL As Single, Diam As Single, MES As Single, VertDiff As Single) As Single
        Return Conv_kN2lbs(mStrTensfromSag(Conv_ft2m(Sag, True), Conv_F2C(Temperature), Conv_ft2m(Span, True), Conv_lbsp10002kgpm(Mass), Conv_lbsp10002kgpm(InitMass), Conv_in22mm2(CSA), Conv_perF2perC(ExpCoeff), Conv_psi2pa(ModElast), Conv_lbs2kN(CBL, True), Conv_in2mm(Diam, True), Conv_ft2m(MES, True), Conv_ft2m(VertDiff, True)))
    End Function

    ''' <summary>
    ''' Conductor-name form; the tension from mStrTensfromSag is held in ten and converted with
    ''' Conv_kN2lbs.
    ''' </summary>
    Public Function StrTensfromSag(Sag As Single, Temperature As Single, Span As Single, Conductor As String, MES As Single, VertDiff As Single) As Single
        Dim ten As Single
        ten = mStrTensfromSag(Conv_ft2m(Sag, True), Conv_F2C(Temperature), Conv_ft2m(Span, True), Conductor, Conv_ft2m(MES, True), Conv_ft2m(VertDiff, True))
        Return Conv_kN2lbs(ten)
    End Function

    ''' <summary>
    ''' The value returned here after Conv_m2ft is in the unit CalcCondLen takes for CatConst, which
    ''' converts it back with Conv_ft2m.
    ''' </summary>
    Public Function CalcCatConst(Sag As Single, VertDiff As Single, Span As Single) As Single
        Return Conv_m2ft(mCalcCatConst(Conv_ft2m(Sag, True), Conv_ft2m(VertDiff, True), Conv_ft2m(Span, True)))
    End Function

    Public Function CalcCondLen(CatConst As Single, Span As Single, Vertdiff As Single) As Single
        Return Conv_m2ft(mCalcCondLen(Conv_ft2m(CatConst, True), Conv_ft2m(Span, True), Conv_ft2m(Vertdiff, True)))
    End Function

    ''' <summary>
    ''' Shows frmFindCond modally, then returns SelectedCond; the dialog result is not checked, so
    ''' the return is whatever SelectedCond holds when the form closes.
    ''' </summary>
    Public Function SelCond() As String
        Dim frmFind As frmFindCond = New frmFindCond
        frmFind.ShowDialog()
        Return SelectedCond
    End Function

    Public Function GetCondParams(cond As String) As CondParameters
        Return mCondParams(cond)
    End Function

    Public Sub ImporttoDatabase(aFile As String)
        CommonDataTables.mImporttoDatabase(aFile)
    End Sub

    Public Function AddConductorsToDB(aColl() As Collection) As Short
        Return CommonDataTables.mAddConductorsToDB(aColl)
    End Function

    Public Function WorkingSetList() As List(Of String)
        Return mAPICommon.mWorkingSetList()
    End Function

    Public Function RetrievePoleTypeFromCollection(dt As DataTable, type1 As String) As DataRow
        Return mRetrievePoleTypeFromCollection(dt, type1)
    End Function

    ''' <summary>
    ''' Loads srf.dll from the application folder, takes the first type whose full name contains
    ''' "clsSRF" (case-insensitive by vbTextCompare), creates it with its parameterless constructor
    ''' and invokes GetSRFlist by reflection. On any failure a message box is shown and, with no
    ''' Return on that path, the function returns Nothing.
    ''' </summary>
    Public Function GetSRF_list()
        Dim r
        Try
            dllpath = My.Application.Info.DirectoryPath & "\srf.dll"
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
            Dim AllTypes() As Type = MyAssembly.GetTypes
            Dim AnObject, t As Type

            For Each AnObject In AllTypes
                If InStr(AnObject.FullName, "clsSRF", vbTextCompare) > 0 Then
                    clsname = AnObject.FullName
                    Exit For
                End If
            Next
            ' If no type matched, clsname still holds the name from an earlier call, or Nothing on
            ' the first, and GetType(Nothing) throws ArgumentNullException into the Catch.
            t = MyAssembly.GetType(clsname)
            Dim SRF = Activator.CreateInstance(t)
            r = CType(t.GetMethod("GetSRFlist").Invoke(SRF, Nothing), System.Array)
            Return r
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetSRF_list, then invokes getSRF with reg, spanLen and the two spare strings.
    ''' Unlike the list and options methods, it rethrows after the message, so callers see the
    ''' exception.
    ''' </summary>
    Public Function GetSRF(reg As String, spanLen As Single, Optional spare As String = "", Optional spare2 As String = "") As Single
        Dim r
        Try
            dllpath = My.Application.Info.DirectoryPath & "\srf.dll"
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
            Dim AllTypes() As Type = MyAssembly.GetTypes
            Dim AnObject, t As Type

            For Each AnObject In AllTypes
                If InStr(AnObject.FullName, "clsSRF", vbTextCompare) > 0 Then
                    clsname = AnObject.FullName
                    Exit For
                End If
            Next
            t = MyAssembly.GetType(clsname)
            Dim SRF = Activator.CreateInstance(t)
            ' Invoke receives the four values boxed in an Object array; the returned object is
            ' cast to Single.
            r = CType(t.GetMethod("getSRF").Invoke(SRF, {reg, spanLen, spare, spare2}), Single)
            Return r
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same lookup again, invoking OptionsString; on failure it shows the message and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetSRFOptionsString() As String
        Dim s As String
        Try
            dllpath = My.Application.Info.DirectoryPath & "\srf.dll"
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
            Dim AllTypes() As Type = MyAssembly.GetTypes
            Dim AnObject, t As Type

            For Each AnObject In AllTypes
                If InStr(AnObject.FullName, "clsSRF", vbTextCompare) > 0 Then
                    clsname = AnObject.FullName
                    Exit For
                End If
            Next
            t = MyAssembly.GetType(clsname)
            Dim SRF = Activator.CreateInstance(t)
            s = CType(t.GetMethod("OptionsString").Invoke(SRF, Nothing), String)
            Return s
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Finds the first type in tensiontable.dll whose full name contains "tensiontable" and invokes
    ''' its kN2Table with the value and conductor. There is no Try, so a missing file, no matching
    ''' type (s stays Nothing and GetType throws) or an error inside the call reaches the caller,
    ''' the last wrapped in TargetInvocationException by reflection.
    ''' </summary>
    Public Function kN2Table(valu As Single, Cond As String) As String
        Dim s As String
        Dim r
        Dim dllpath As String = My.Application.Info.DirectoryPath & "\tensiontable.dll"
        Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
        Dim AllTypes() As Type = MyAssembly.GetTypes
        Dim AnObject, t As Type

        For Each AnObject In AllTypes
            If InStr(AnObject.FullName, "tensiontable", vbTextCompare) > 0 Then
                s = AnObject.FullName
                Exit For
            End If
        Next
        t = MyAssembly.GetType(s)
        Dim obj As Object = Activator.CreateInstance(t)
        r = CType(t.GetMethod("kN2Table").Invoke(obj, {valu, Cond}), String)
        Return r.ToString
    End Function

    ''' <summary>
    ''' Reverse of kN2Table through the library's Table2kN; the Object result is cast to Single into
    ''' r and again on return, and errors propagate the same way.
    ''' </summary>
    Public Function TabletokN(valu As String, Cond As String) As Single
        Dim s As String
        Dim r
        Dim dllpath As String = My.Application.Info.DirectoryPath & "\tensiontable.dll"
        Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
        Dim AllTypes() As Type = MyAssembly.GetTypes
        Dim AnObject, t As Type

        For Each AnObject In AllTypes
            If InStr(AnObject.FullName, "tensiontable", vbTextCompare) > 0 Then
                s = AnObject.FullName
                Exit For
            End If
        Next
        t = MyAssembly.GetType(s)
        Dim obj As Object = Activator.CreateInstance(t)
        r = CType(t.GetMethod("Table2kN").Invoke(obj, {valu, Cond}), Single)
        Return CType(r, Single)
    End Function

    ''' <summary>
    ''' Asks the library's Valid method whether a table string is accepted; errors propagate as in
    ''' kN2Table.
    ''' </summary>
    Public Function TableValid(valu As String) As Boolean
        Dim s As String
        Dim r
        Dim dllpath As String = My.Application.Info.DirectoryPath & "\tensiontable.dll"
        Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
        Dim AllTypes() As Type = MyAssembly.GetTypes
        Dim AnObject, t As Type

        For Each AnObject In AllTypes
            If InStr(AnObject.FullName, "tensiontable", vbTextCompare) > 0 Then
                s = AnObject.FullName
                Exit For
            End If
        Next
        t = MyAssembly.GetType(s)
        Dim obj As Object = Activator.CreateInstance(t)
        r = CType(t.GetMethod("Valid").Invoke(obj, {valu}), Boolean)
        Return CType(r, Boolean)
    End Function

    ''' <summary>
    ''' Passes valu, untyped, to the library's OnStart; every error, a missing file included, is
    ''' swallowed with no message.
    ''' </summary>
    Public Sub LoadTensionTableAtStart(valu)
        Dim s As String
        Try
            Dim dllpath As String = My.Application.Info.DirectoryPath & "\tensiontable.dll"
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(dllpath)
            Dim AllTypes() As Type = MyAssembly.GetTypes
            Dim AnObject, t As Type

            For Each AnObject In AllTypes
                If InStr(AnObject.FullName, "tensiontable", vbTextCompare) > 0 Then
                    s = AnObject.FullName
                    Exit For
                End If
            Next
            t = MyAssembly.GetType(s)
            Dim obj As Object = Activator.CreateInstance(t)
            t.GetMethod("OnStart").Invoke(obj, {valu})
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' These wrappers expose the Conv_ helpers to callers, and those whose helper takes a second
    ''' argument always pass True; Convlbsp10002kgpm and Convlb10002kgm call the same helper, as do
    ''' Convlbs2kN and Convlb2kN.
    ''' </summary>
    Public Function Convin2mm(what As Single) As Single
        Return Conv_in2mm(what, True)
    End Function
    Public Function Convlbft32kgm3(what As Single) As Single
        Return Conv_lbpft32kgpm3(what)
    End Function
    Public Function Convft2m(what As Single) As Single
        Return Conv_ft2m(what, True)
    End Function
    Public Function Convm2ft(what As Single) As Single
        Return Conv_m2ft(what)
    End Function
    Public Function Convlb10002kgm(what As Single) As Single
        Return Conv_lbsp10002kgpm(what)
    End Function
    Public Function Convmm2in(what As Single) As Single
        Return Conv_mm2in(what)
    End Function
    Public Function Convlb2kN(what As Single) As Single
        Return Conv_lbs2kN(what, True)
    End Function
    Public Function Convin22mm2(what As Single) As Single
        Return Conv_in22mm2(what)
    End Function
    Public Function ConvperF2perC(what As Single) As Single
        Return Conv_perF2perC(what)
    End Function
    Public Function Convpsi2pa(what As Single) As Single
        Return Conv_psi2pa(what)
    End Function
    Public Function Convlbsp10002kgpm(what As Single) As Single
        Return Conv_lbsp10002kgpm(what)
    End Function
    Public Function Convlbs2kN(what As Single) As Single
        Return Conv_lbs2kN(what, True)
    End Function
    Public Function ConvkN2lbs(what As Single) As Single
        Return Conv_kN2lbs(what)
    End Function
    Public Function ConvNpm2lbpft(what As Single) As Single
        Return Conv_Npm2lbpft(what)
    End Function

    ''' <summary>
    ''' Metric divides by 1000 (300 gives 0.3), otherwise by 12 (18 gives 1.5). PoleData0 keeps a
    ''' private copy because a nested structure cannot call this instance method without a
    ''' clsBririRex instance.
    ''' </summary>
    Public Function Conv_inmm2ftm(what As Single) As Single
        'converts in or mm into ft or m depending on the Metric variable
        If Metric Then
            Return what / 1000
        Else
            Return what / 12
        End If
    End Function

    ''' <summary>
    ''' The span lengths go to mCalcMES unconverted, unlike most methods here.
    ''' </summary>
    Public Function CalcMES(SpanLens() As Single) As Single
        Return mAPICommon.mCalcMES(SpanLens)
    End Function

    ''' <summary>
    ''' Loads ice.dll, picks the first type whose full name contains "IceLoading.IceLoading" and
    ''' invokes LoadingList with no arguments. On failure it shows a message and returns Nothing,
    ''' not the empty list created above.
    ''' </summary>
    Public Function IceList() As List(Of String)
        'retrieves the ice loading file options
        'input nothing
        'returns a list of descriptions
        'calling form should provide the name to be used elsewhere
        Dim iceFileOptions As New List(Of String)
        Dim type As String
        Dim sFilename As String
        Try
            'find the correct class in the dll
            sFilename = My.Application.Info.DirectoryPath & "\ice.dll"

            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(sFilename)
            Dim AllTypes() As Type = MyAssembly.GetTypes
            Dim AnObject, t As Type

            For Each AnObject In AllTypes
                If InStr(AnObject.FullName, "IceLoading.IceLoading", vbTextCompare) > 0 Then
                    type = AnObject.FullName
                    Exit For
                End If
            Next
            t = MyAssembly.GetType(type)
            Dim instance As Object = Activator.CreateInstance(t)

            'Calls LoadingList, which returns a list(of string) containing all the descriptions
            iceFileOptions = CType(t.GetMethod("LoadingList").Invoke(instance, New Object() {}), List(Of String))
            Return iceFileOptions
        Catch ex As Exception
            MsgBox("error in IceList" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns mFormIcon's result as Object, since no return type is declared.
    ''' </summary>
    Public Function FormIcon()
        Return mFormIcon()
    End Function
#Region "Options"
    ''' <summary>
    ''' Rewrites the whole options file: reads it from CommonInfo("OptionsIniPath"), deserializes
    ''' with JavaScriptSerializer, removes the top-level section and serializes it back over the
    ''' file. Layout in the file is lost because Serialize writes compact JSON. There is no Try, so
    ''' read, parse or write errors go to the caller.
    ''' </summary>
    Public Sub OptDelSection(sect As String)
        Dim path As String = CommonInfo("OptionsIniPath")
        Dim jsonTxt As System.IO.StreamReader
        Dim jsonDeser As Object
        Dim w As System.IO.StreamWriter
        Dim jsonS As Object
        jsonTxt = New System.IO.StreamReader(path)
        Dim jsonString As String = jsonTxt.ReadToEnd
        jsonTxt.Close()
        Dim ser As New JavaScriptSerializer
        jsonDeser = ser.DeserializeObject(jsonString)
        ' Late-bound call on Object; a JSON object deserializes to Dictionary(Of String, Object),
        ' whose Remove leaves it unchanged when the section is absent.
        jsonDeser.Remove(sect)
        jsonS = ser.Serialize(jsonDeser)
        w = New System.IO.StreamWriter(path, False)
        w.Write(jsonS)
        w.Close()

    End Sub
    ''' <summary>
    ''' Two-argument form passes "0" as the default.
    ''' </summary>
    Public Function GetPnWOpt(sect As String, key As String) As Object
        Return GetPnWOpt(sect, key, "0")
    End Function

    ''' <summary>
    ''' Every option read goes through mAPICommon.GetPnWOptEX, which receives the default unchanged.
    ''' </summary>
    Public Function GetPnWOpt(sect As String, key As String, Def As Object) As Object
        Return mAPICommon.GetPnWOptEX(sect, key, Def)
    End Function

    ''' <summary>
    ''' Writes through mAPICommon.SetPnWOptEX; SetPnWOpt0 below instead edits the file at
    ''' CommonInfo("polesnwiresinipath") itself.
    ''' </summary>
    Public Function SetPnWOpt(sect As String, key As String, value As String) As Boolean
        Return mAPICommon.SetPnWOptEX(sect, key, value)
    End Function

    ''' <summary>
    ''' Reads the JSON file, creates the section as a Dictionary(Of String, String) if missing, sets
    ''' the key and rewrites the file. A KeyNotFoundException, such as CommonInfo lacking the path
    ''' key, leaves silently with the default False; any other error shows a message and returns
    ''' False.
    ''' </summary>
    Public Function SetPnWOpt0(sect As String, key As String, value As String) As Boolean
        Dim jsonTxt As System.IO.StreamReader
        Dim jsonDeser As Object
        Dim w As System.IO.StreamWriter
        Dim jsonS As Object
        Try
            Dim path As String = CommonInfo("polesnwiresinipath")
            jsonTxt = New System.IO.StreamReader(path)
            Dim jsonString As String = jsonTxt.ReadToEnd
            jsonTxt.Close()
            Dim ser As New JavaScriptSerializer
            jsonDeser = ser.DeserializeObject(jsonString)
            ' containskey and the nested indexers are late-bound calls on Object; if the section
            ' exists but is not a JSON object, the assignment below throws and lands in the
            ' general Catch.
            If Not jsonDeser.containskey(sect) Then jsonDeser(sect) = New Dictionary(Of String, String)
            jsonDeser(sect)(key) = value
            jsonS = ser.Serialize(jsonDeser)
            w = New System.IO.StreamWriter(path, False)
            w.Write(jsonS)
            w.Close()
            Return True
        Catch ex As KeyNotFoundException
            'skip if not found
            Exit Function
        Catch ex As Exception
            MsgBox("Set PnW Option error" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Poles 'n' Wires")
            Return False
        End Try

    End Function
#End Region
    ''' <summary>
    ''' Delegates to mAPICommon.GetVal to turn an arbitrary object into a Single.
    ''' </summary>
    Public Function GetVal(ByVal o As Object) As Single
        Return mAPICommon.GetVal(o)
    End Function

    Public Function GetPDFfilename(ByVal root As String) As String
        Return mAPICommon.GetPDFfilename(root)
    End Function
#End Region
#Region "Structures"
    ''' <summary>
    ''' HtAG and TipHt both read _HtAG1, so TipHt always equals HtAG; _HtAG1 is public and can also
    ''' be set directly.
    ''' </summary>
    Public Structure PoleData0
        Public ID As String
        Public ReadOnly Property TipHt As Single
            'height at pole top
            Get
                Return _HtAG1
            End Get
        End Property
        Public _HtAG1 As Single
        Public Property HtAG As Single 'Ht AG in m or ft, depending on system
            Get
                Return _HtAG1
            End Get
            Set(value As Single)
                _HtAG1 = value
            End Set
        End Property
        Public Length As Single 'Length in m or ft, depending on system
        Public Sinking As Single
        Public AveDiam As Single
        Public Type As String 'Type name pre-Dec-2008 or "User defined"
        Public Orient As Single 'angle that face is off orthogonal
        Public WidthSideAve As Single
        Public WidthFaceAve As Single
        Public Round As Boolean 'If round then AveDiam is valid
        Public Flex As Single 'pole flex constant
        ''' <summary>
        ''' For an empty or "User defined" Type the average diameter goes through the private
        ''' Conv_inmm2ftm. Otherwise the diameter tapers linearly from butt to tip over HtAG using
        ''' the StructuresDB entry in millimetres: butt 300, tip 200, Ht 5, HtAG 10 give 0.3 − 0.1 ×
        ''' 0.5 = 0.25. Ht 0 gives the butt value and Ht equal to HtAG the tip value; the result is
        ''' rounded to three decimals.
        ''' </summary>
        Public Function PoleDiamAtHt(Ht As Single) As Single
            Try
                Dim d As Single
                Select Case Type
                    Case "", "User defined"
                        d = Conv_inmm2ftm(AveDiam)
                    Case Else
                        ' An unknown Type makes Item throw; the Catch shows a message and returns
                        ' Nothing, which is 0 for a Single. HtAG of 0 does not throw, because
                        ' Single division gives Infinity or NaN instead.
                        Dim stru As StructParameters = CType(clsBririRex.StructuresDB.Item(Type), StructParameters)
                        d = (stru.diamButtLong / 1000 - (stru.diamButtLong - stru.diamTipLong) / 1000 * (Ht / HtAG))
                End Select
                Return Math.Round(d, 3)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Diameter @ ht")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Same rule as the class's Conv_inmm2ftm; it reads the shared Metric flag directly since
        ''' the structure has no clsBririRex instance to call through.
        ''' </summary>
        Private Function Conv_inmm2ftm(what As Single) As Single
            'converts in or mm into ft or m depending on the Metric variable
            If clsBririRex.Metric Then
                Return what / 1000
            Else
                Return what / 12
            End If
        End Function

    End Structure

    ''' <summary>
    ''' Value-type record of conductor properties, with the field names the methods read from
    ''' CondParameters, such as CBL and Mass.
    ''' </summary>
    Public Structure CondParameters0
        Public CSA As Single
        Public ExpCoeff As Single
        Public ModElast As Single
        Public Mass As Single
        Public Diam As Single
        Public CBL As Single
        Public Code As String
        Public Name1 As String
        Public Name2 As String
        Public Material As String
        Public Insulation As String
        Public NumStrands As Short
        Public StrandDiam As Single
        Public Drag As Single
        Public InitMass As Single
        Public InitDiam As Single
        Public Staywire As Boolean
        Public TempCoeff As Single
        Public Resistance As Single
        Public SetName As String
        Public Bundled As Boolean
    End Structure

    ''' <summary>
    ''' Value-type record of one plant item; its Include, AttHt and Dir match the settings held
    ''' separately in the shared Plant fields above.
    ''' </summary>
    Public Structure PlantonPole
        Public Code As String
        Public Include As Boolean
        Public AttHt As Single
        Public Dir As Single
    End Structure

    Public Structure aConstr0
        Public code As String
        Public description As String
        Public strain As Boolean
        Public refDefault As Single
        Public refDBT As Single
        Public refDBSCct As Single
        Public refDNomHt As Single
        Public nomVoltLL As Single
        Public nomVoltLG As Single
        Public suspenInsu As Boolean
        Public insuLength As Single
        Public insuWeight As Single
        Public limitMaxWindSpan As Single
        Public limitMaxWeightSpan As Single
        Public limitMaxTorsionalForce As Single
        Public limitMinDevAngle As Single
        Public limitMaxDevAngle As Single
        Public numAttachPts As Short
        Public attachHt As String
        Public attachOutreach As String
        Public weight As Single
        Public Favourite As Boolean
        Public setName As String
        Public filename As String
    End Structure

    Public Structure aplant0
        Public code As String
        Public weight As Single
        Public attachHt As Single
        Public Offset As Single
        Public orientation As Single
        Public areaFace As Single
        Public areaSide As Single
        Public force As Single
        Public calcType As Single
        Public setName As String
        Public force1 As Single
        Public nwforce As Single
        Public dforce As Single

    End Structure
#End Region
End Class
