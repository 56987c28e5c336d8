' Loads the pole, conductor, plant, construction, stay and species tables from XML or SQL into
' keyed collections, saves edited tables back, reads and writes options, and runs the structural
' and conductor calculations that use those collections. The loaders fill paired collections, one
' built with the unit-conversion flag set and one from raw values. The calculations look items up
' by code in collections such as StructuresDB, staysdb and conddb, so LoadDBsfromXML, and LoadOpts
' for the option cache, must run before the weight, stay and centroid routines. Stay tensions come
' from a closed-form 3D solution when the geometry passes a conditioning test, and otherwise from
' a 2D hinged-pole analysis that needs pole stiffness from the species table. Conductor tension
' comes from a change-of-state cubic, and sag and blowout build on that tension. Many routines
' catch their own errors, show a message box and return zero, an empty value or a default instead
' of throwing.
Imports Structures.modStructures
Imports Structures.modDBs
Imports Structures.modVariables
Imports StayCalcs
Imports Newtonsoft.Json

Partial Public Class clsAPICommon
    ''' <summary>
    ''' When False, mActTensCalc, both mSagCalc overloads and both mCalcMES overloads skip their
    ''' work and return 0, the default for Single.
    ''' </summary>
    Public mSecurityOKc As Boolean = True

    Public Shared CondsAreLoaded As Boolean = False
    ''' <summary>
    ''' When True, the loaders below do not show message boxes for duplicate or failing pole, plant,
    ''' construction, conductor and species records, and loading goes on quietly.
    ''' </summary>
    Public Shared IsAnetworkLicence As Boolean = False
    Public Shared LoadDBThread As System.Threading.Thread
    ''' <summary>
    ''' Standard gravity in m/s². It turns masses in kg (kg per metre for conductors) into forces in
    ''' N, and with a further /1000 into kN.
    ''' </summary>
    Public ReadOnly Property G_Metric As Single
        Get
            Return 9.80665
        End Get
    End Property
    'API end point used these next
    Public Property StressStrain As Boolean
    ''' <summary>
    ''' TheModel is late bound, so each member used on it (StructuresDB, staysdb, conddb, GetPnWOpt,
    ''' pnwdb and others) is resolved at run time. A misspelt or missing member fails only when it
    ''' is reached, usually inside a Try that turns the error into a message box and a default
    ''' result.
    ''' </summary>
    Public Property TheModel As Object
        Get
            Return _themodel
        End Get
        Set
            _themodel = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 in stress-strain mode. Otherwise the pole weight above ground and the plant
    ''' weights are each multiplied by G_Metric/1000. For example, a pole part of 765 and one plant
    ''' of 50 give 7.502 + 0.490 = 7.99, which the Integer accumulator rounds to 8, so the result is
    ''' always a whole number.
    ''' </summary>
    Public Function CalcGs(Plant1include As Boolean, Plant As Object, Plant2Include As Boolean, Plant2 As Object,
                           _ThePoleBeingDone As Object) As Single
        Try
            ' Kept in an instance field that GetPoleWtAboveGnd and its taper helpers share.
            ' Because this is shared state, calls on one instance must not overlap.
            ThePoleBeingDone = _ThePoleBeingDone
            Dim GsPlusGt As Integer = 0
            If StressStrain Then Return 0
            Dim GsPlant1 As Single
            Dim GsPlant2 As Single = 0
            ' The first plant's force is put into GsPlant2 and the second plant's is added to it,
            ' so GsPlant2 carries all plant load while GsPlant1 later carries the pole.
            If Plant1include And Not IsNothing(Plant) Then GsPlant2 = Plant.weight * G_Metric / 1000
            ' Plant2 has no Nothing check, so a True flag with no second plant raises an exception
            ' and the whole result drops to 0 through the Catch.
            If Plant2Include Then GsPlant2 += Plant2.weight * G_Metric / 1000

            Dim GsPole As Single
            ' A pole type that is missing from StructuresDB gives zero pole weight instead of an
            ' error, so only the plant load is left.
            If Not IsNothing(ThePoleBeingDone.Type) AndAlso TheModel.StructuresDB.Contains(ThePoleBeingDone.Type) Then
                GsPole = GetPoleWtAboveGnd(ThePoleBeingDone)
            Else
                GsPole = 0
            End If
            GsPlant1 = GsPole * G_Metric / 1000
            GsPlusGt += GsPlant1 + GsPlant2
            Return GsPlusGt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return 0
        End Try
    End Function
#Region "Weight of pole above ground"
    ''' <summary>
    ''' GetPoleWtAboveGnd sets these working values and TipFromTaper, ButtFromTaper and
    ''' GndFromTaperMidHt read them. The helpers give stale results if they run before
    ''' GetPoleWtAboveGnd has set the values for the current pole.
    ''' </summary>
    Dim ThePoleBeingDone As Object, len, tipht, avedi As Single

    ''' <summary>
    ''' Scales the catalogue total weight by the ratio of two frustum volumes: one over tipht ending
    ''' at the ground-line diameter, divided by one over len ending at the butt diameter. Each
    ''' diameter is taken from the catalogue, or from the taper estimate when the catalogue gives
    ''' zero. On an exception it shows a message and returns 0.
    ''' </summary>
    Private Function GetPoleWtAboveGnd(aPol) As Single
        Try
            Dim topDiam As Single
            Dim GLdiam As Single

            ' The pole type code is the key into the structures collection. CalcGs has already
            ' checked that the key is present.
            Dim k As String = aPol.type
            Dim GLdiamConstruct As Single

            Dim PoleParameters = TheModel.structuresdb.item(k)


            Dim WtTotal As Single = PoleParameters.weighttotal 'lbs

            len = aPol.length
            tipht = aPol.tipht
            ' Divided by 1000 so it matches the catalogue diameters, which are also divided by
            ' 1000 below.
            avedi = aPol.avediam / 1000

            ' When a transverse diameter exists, the longitudinal and transverse values are
            ' averaged and scaled in one step by dividing by 2000. For example, 250 and 270 give
            ' 0.26.
            If PoleParameters.diamtiptrans > 0 Then
                topDiam = Math.Round((PoleParameters.diamtiplong + PoleParameters.diamtiptrans) / 2000, 2)
            Else
                topDiam = PoleParameters.diamtiplong / 1000
            End If

            ' A zero tip diameter in the catalogue falls back to a value projected from the
            ' average diameter and the taper.
            If topDiam = 0 Then
                topDiam = TipFromTaper()
            End If

            If PoleParameters.diambutttrans > 0 Then
                GLdiamConstruct = Math.Round((PoleParameters.diambuttlong + PoleParameters.diambutttrans) / 2000, 2)
            Else
                GLdiamConstruct = PoleParameters.diambuttlong / 1000
            End If

            'construction dia takes precedence over pole file
            If GLdiamConstruct = 0 Then
                GLdiamConstruct = ButtFromTaper()
            End If

            ' The ground-line diameter follows the same average-or-longitudinal rule as the tip
            ' and the butt. When it is zero, the taper estimate at mid height is used instead.
            If PoleParameters.diamgltrans > 0 Then
                GLdiam = Math.Round((PoleParameters.diamgllong + PoleParameters.diamgltrans) / 2000, 2)
            Else
                GLdiam = PoleParameters.diamgllong / 1000
            End If

            If GLdiam = 0 Then
                GLdiam = GndFromTaperMidHt()
            End If

            ' This is the frustum volume π/3·h·(r1² + r2² + r1·r2) over the whole length, from tip
            ' to butt. The term topDiam*GLdiamConstruct/4 is r1·r2.
            Dim TheVolOfThePoleAG As Single = Math.PI / 3 * len * (
                                ((topDiam / 2) ^ 2 + (GLdiamConstruct / 2) ^ 2 + topDiam * GLdiamConstruct / 4))

            ' The same frustum formula over tipht, with the ground-line diameter as the lower end,
            ' so it covers the part above ground.
            Dim TheVolOfThePole As Single = Math.PI / 3 * tipht * (((topDiam / 2) ^ 2 + (
                                    GLdiam / 2) ^ 2 + topDiam * GLdiam / 4))
            Dim Wattp = Math.Round(WtTotal * TheVolOfThePole / TheVolOfThePoleAG, 0)
            Return Wattp
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Treats avedi as the diameter at mid height above ground and subtracts the taper over half of
    ''' tipht. For example, avedi 0.25, tipht 10 and taper 8 give 0.25 − 5·0.008 = 0.21. After an
    ''' exception message the function returns 0, the default for Single.
    ''' </summary>
    Private Function TipFromTaper() As Single
        Try
            Dim tip = CSng(avedi - tipht / 2 * (GetTheTaper() / 1000))
            Return tip
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' The taper is 10 when the model's standard code is 4. Otherwise it is the "tipload"/"taper"
    ''' option, with "8" as the default. Each caller divides the value by 1000.
    ''' </summary>
    Private Function GetTheTaper() As Single
        Try
            Dim Taper As Single
            If TheModel.standardtouse = 4 Then
                Taper = 10.0 'ESAA
            Else
                ' The late-bound option value is converted to Single without a cast check. A
                ' non-numeric entry throws, and after the message the function returns 0.
                Taper = TheModel.getpnwopt("tipload", "taper", "8")
            End If
            Return Taper
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Adds the taper over the distance from mid height down to the butt, which is half of tipht
    ''' plus the buried length len − tipht. With avedi 0.25, tipht 10, len 12 and taper 8, the butt
    ''' is 0.25 + 7·0.008 = 0.306.
    ''' </summary>
    Private Function ButtFromTaper() As Single
        Try
            Return CSng(avedi + (tipht / 2 + (len - tipht)) * (GetTheTaper() / 1000))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Adds the taper over half of tipht, projecting from mid height down to ground line. The same
    ''' inputs give 0.25 + 0.04 = 0.29.
    ''' </summary>
    Private Function GndFromTaperMidHt() As Single
        Try
            Return avedi + tipht / 2 * (GetTheTaper() / 1000)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' The custom pole file sits beside the options file. This takes the folder part of the
    ''' "optionsinipath" entry and returns "" when the entry is missing or unusable.
    ''' GetCustomPoleDBpath then builds a path at the drive root.
    ''' </summary>
    Public Function CustomPolesPath() As String
        Try
            Dim CPpath = CStr(TheModel.CommonInfo.item("optionsinipath"))
            CPpath = System.IO.Path.GetDirectoryName(CPpath)
            Return CPpath
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Empties every loaded database so they can be filled again. This must run before a reload
    ''' because Collection.Add rejects keys that are already present.
    ''' </summary>
    Public Sub ClearCollections()
        Try
            TheModel.CondDB.clear()
            TheModel.CondDB_orig.clear()
            TheModel.StructuresDB.Clear()
            TheModel.StructuresDB_orig.Clear()
            Try 'used apicommon public class in SnW so Poles_table not there
                Poles_table.Clear()
            Catch ex As Exception

            End Try

            TheModel.SpeciesDB.clear()
            TheModel.PlantDB.clear()
            ' TheModel may not have a Constructions_table either. Its clear is guarded on its own
            ' so a failure here does not stop the clears that follow.
            Try
                TheModel.Constructions_table.clear()
            Catch ex As Exception

            End Try
            TheModel.ConstrDB.clear()
            TheModel.staysdb.Clear()

            ' These are the temporary pole collections that LoadInTempPoleTable fills.
            StructuresDB_temp.Clear()
            StructuresDB_temp_orig.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Parses the object's text as Single using the current culture. Text that does not parse gives
    ''' 0, and Nothing also gives 0 because ToString throws into the Catch.
    ''' </summary>
    Public Function GetVal(o As Object) As Single
        'eg GetVal(CSng(350.0))
        Try
            Dim res As Single
            If Single.TryParse(o.ToString, res) Then
                Return res
            Else
                Return 0
            End If

        Catch ex As Exception
            Return 0
        End Try
    End Function
    'Stays
    Public Function GetPDFfilename(root As String) As String
        Try
            ' The prefix is a two-digit year, month and day, then hour and minute, so PDF names
            ' sort by creation time to the minute.
            Dim pre As String = Now.ToString("yyMMdd_HHmm_")

            Dim filename As String = ""
            Dim path As String = ""

            ' With a blank root, GetTempFileName creates an empty file in the temp folder. Only
            ' its base name is used, and the PDF goes in the temp folder.
            If root.Trim = "" Then
                filename = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetTempFileName)
                path = System.IO.Path.GetTempPath

            Else
                filename = System.IO.Path.GetFileNameWithoutExtension(root)
                path = System.IO.Path.GetDirectoryName(root)
            End If

            ' A bare name such as "report.pdf" has no folder part, so GetDirectoryName gives ""
            ' and the temp folder is used.
            If path = "" Then path = System.IO.Path.GetTempPath


            Dim rootWpath As String = path & "\" & pre & filename
            Dim fileT As String

            ' While the candidate is locked, suffixes _A to _Z are tried in turn. If all 26 are
            ' locked, the loop exits and the _Z name is returned anyway.
            Dim i As Short = Asc("A")

            fileT = rootWpath
            ' IsFileLocked returns False for a file that does not exist. An existing file that can
            ' be opened exclusively also counts as free.
            Do While IsFileLocked(fileT & ".pdf")
                If i <= Asc("Z") Then
                    fileT = rootWpath & "_" & Chr(i)
                Else
                    Exit Do
                End If
                i += 1
            Loop

            Return fileT & ".pdf"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Tries to open the file for exclusive read-write access. An IOException means another handle
    ''' holds it. A missing file returns False. Other exceptions, such as access denied, are not
    ''' caught here and go to the caller.
    ''' </summary>
    Private Function IsFileLocked(file_ As String) As Boolean
        'https://forums.asp.net/t/1835136.aspx?Can+I+overwrite+a+file+if+it+is+locked+

        Dim stream As IO.FileStream = Nothing
        Try
            Dim fl As New IO.FileInfo(file_)
            If Not fl.Exists Then Return False
            stream = Nothing
            stream = fl.Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)

        Catch ex As IO.IOException
            Return True

        Finally
            ' The Finally block closes the probe stream so the check itself does not leave the
            ' file locked.
            If Not (stream Is Nothing) Then
                stream.Close()
            End If
        End Try
        Return False
    End Function
    'overload
    Public Function Calc_Twostays(Tipld As Single, PoleHt As Single, TipDir As Single,
                              Stay1 As modStructures.aStay, Stay2 As modStructures.aStay) As (Single, Single, Single, Boolean)
        ' Passes zero ground diameter and an empty class, type and ID. DoWeHaveWhatWeNeedFor2Dcalc
        ' therefore always fails for this overload, so only the 3D route can produce tensions.
        ' Otherwise the result is the insufficient-data message and a Nothing result.
        Return Calc_Twostays(Tipld, PoleHt, TipDir, Stay1, Stay2, 0, "", "", "")
    End Function
    ''' <summary>
    ''' Returns the tension in each stay, their combined vertical component and a validity flag. The
    ''' closed-form 3D solution is tried first. Only when the geometry fails _3DValidityCheck1 does
    ''' it fall back to a 2D hinged-pole analysis. Returning Nothing gives (0, 0, 0, False).
    ''' </summary>
    Public Function Calc_Twostays(Tipld As Single, PoleHt As Single, TipDir As Single,
                                  Stay1 As modStructures.aStay, Stay2 As modStructures.aStay, PoleGndDiam As Single,
                                  PoleClass As String, PoleType As String, Optional PoleID As String = "") As _
        (dir1Load As Single, dir2Load As Single, vertLoad As Single, valid As Boolean)

        Dim What, PoleLabel As String
        PoleLabel = ""
        ' The pole label is added to the messages only when an ID is given.
        If PoleID <> "" Then PoleLabel = ", Pole ID: " & PoleID

        Try
            Dim s1 As String
            Dim s2 As String
            s1 = Stay1.StayModelCode
            s2 = Stay2.StayModelCode
            ' Stay angles are measured from the direction opposite the tip load. For example,
            ' TipDir 270 gives 450, which wraps to 90. TipDir of exactly 180 gives 360, which is
            ' left unchanged.
            Dim tipDirOpposite As Single = TipDir + 180
            If tipDirOpposite > 360 Then tipDirOpposite -= 360

            ' The first stay gets no partner, so its alpha keeps its sign. The second stay is
            ' passed stay 1's direction so GetAlphaBeta can flip its alpha through BalancedStays.
            Dim [aS] As (Single, Single) = GetAlphaBeta(Stay1.Direction, Stay1.AttHt, Stay1.AngletoGnd, tipDirOpposite,
                                                      Nothing)
            Dim bS As (Single, Single) = GetAlphaBeta(Stay2.Direction, Stay2.AttHt, Stay2.AngletoGnd, tipDirOpposite,
                                                      Stay1.Direction)

            ' The 3D formula is used only when the denominator term that both its tensions share
            ' is large enough.
            If _3DValidityCheck1([aS], bS, Stay1.Direction, Stay2.Direction, TipDir) Then
                Return _3D_2staySolution(Tipld, PoleHt, Stay1.AttHt, Stay1.AngletoGnd, Stay2.AttHt, Stay2.AngletoGnd, [aS],
                                         bS)
            Else
                If DoWeHaveWhatWeNeedFor2Dcalc(PoleGndDiam, PoleType, PoleClass, s1, s2) Then
                    ' Pole stiffness is needed only for the 2D model. A type or class with no
                    ' usable species entry gives Nothing.
                    Dim ModElast = GetThePoleModElast(PoleType, PoleClass)

                    If ModElast IsNot Nothing Then
                        Return DoA2Dcalc(Tipld, PoleHt, Stay1, Stay2, PoleGndDiam, s1, s2, ModElast)
                    End If
                    ' Reached only when ModElast is Nothing. The ":1" and ":2" suffixes in the
                    ' caption tell missing stiffness apart from missing stay or pole data.
                    What = "Insufficient data to calculate stay tensions" & PoleLabel
                    MsgBox(What, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & ":1")
                Else
                    What = "Insufficient data to calculate stay tensions" & PoleLabel
                    MsgBox(What, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & ":2")
                End If
                ' Nothing for a value tuple gives all zeros with valid set to False.
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & ":3")
            Return (0, 0, 0, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds two 2D stay models from the stay catalogue and the conductor parameters, then runs
    ''' the hinged-pole analysis, which sets a tension on each stay object. Returns both tensions
    ''' and the summed vertical component T·sin(angle). The ByRef stay codes are not changed here.
    ''' </summary>
    Private Function DoA2Dcalc(Tipld As Single, PoleHt As Single, Stay1 As modStructures.aStay, Stay2 As modStructures.aStay, PoleGndDiam As Single, ByRef Stay1Code As String, ByRef Stay2Code As String,
                               PoleModElast As Single?) As (Single, Single, Single, Boolean)
        Try
            ' The lookup chain runs from stay code to stay catalogue entry to wire code to
            ' conductor. A missing key raises an exception and the result becomes Nothing through
            ' the Catch.
            Dim Stay1Comp As modStructures.aStayItemFromDB = TheModel.staysdb.Item(Stay1Code)
            Dim Stay2Comp As modStructures.aStayItemFromDB = TheModel.staysdb.Item(Stay2Code)
            Dim COND1Comp As modStructures.CondParameters = TheModel.conddb.Item(Stay1Comp.WireCode)
            Dim COND2Comp As modStructures.CondParameters = TheModel.conddb.Item(Stay2Comp.WireCode)

            ' The conductor's elastic modulus is scaled by 1e9 before it goes to Stay2D. CSA and
            ' attachment height are passed as stored.
            Dim Stay1Obj As New StayCalcs.Stay2D(Stay1.AngletoGnd, COND1Comp.CSA, Stay1.AttHt, COND1Comp.ModElast * 1000000000.0)
            Dim Stay2Obj As New StayCalcs.Stay2D(Stay2.AngletoGnd, COND2Comp.CSA, Stay2.AttHt, COND2Comp.ModElast * 1000000000.0)
            Dim pole As New PoleWith2Dstays(PoleGndDiam, PoleHt, PoleModElast, New List(Of Stay2D) From
                {Stay1Obj, Stay2Obj}, Tipld)

            ' This must run before the tensions are read. Tension is nullable, and .Value throws
            ' if the analysis left it empty, which ends in the Catch.
            pole.AnalyseHingedPole2Stays2D()
            Dim T1 = Stay1Obj.tension.Value
            Dim T2 = Stay2Obj.tension.Value
            ' Sums the vertical components. For example, tensions of 10 and 8 at 45° and 60° give
            ' 7.07 + 6.93 = 14.00.
            Dim x = Stay1Obj.tension * Sind(Stay1.AngletoGnd)
            Dim y = Stay2Obj.tension * Sind(Stay2.AngletoGnd)
            Dim z = x + y
            Return (T1, T2, z.Value, True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Finds pole stiffness in the species collection. A type with a non-zero strength group uses
    ''' key "S" plus the group, so group 3 gives "S3". Otherwise the class is used as a species
    ''' code. The value is scaled by 1e6, and Nothing is returned when no entry matches.
    ''' </summary>
    Private Function GetThePoleModElast(pType As String, pClass As String) As Single?
        Try
            If pType.Length > 0 AndAlso TheModel.StructuresDB.Contains(pType) Then
                Dim pole As modStructures.StructParameters = TheModel.StructuresDB.Item(pType)
                Dim PoleSpecies As modStructures.aSpecies
                ' A DBNull or "0" strength group means none is set, so the class is tried next.
                If Not IsDBNull(pole.StrengthGroup) AndAlso pole.StrengthGroup.ToString <> "0" Then
                    PoleSpecies = TheModel.speciesdb.item("S" & pole.StrengthGroup.ToString)
                    Return PoleSpecies.ModElast * 1000000.0
                ElseIf TheModel.speciesdb.contains(pClass) Then
                    PoleSpecies = TheModel.speciesdb.item(pClass)
                    Return PoleSpecies.ModElast * 1000000.0
                End If
            Else
                ' For an empty or unknown type, the class alone is tried as the species code.
                If pClass.Length > 0 AndAlso TheModel.speciesdb.contains(pClass) Then
                    Dim PoleSpecies As modStructures.aSpecies = TheModel.speciesdb.item(pClass)
                    Return PoleSpecies.ModElast * 1000000.0
                End If
            End If
            Return Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the ground diameter is positive, both stay codes are non-empty and
    ''' present in staysdb, both have wire codes, and the class or the type is non-empty. It does
    ''' not check that the wire codes exist in the conductor collection; DoA2Dcalc catches that case
    ''' itself. An exception gives False.
    ''' </summary>
    Private Function DoWeHaveWhatWeNeedFor2Dcalc(PoleGndDiam As Single, PoleType As String, PoleClass As String, Stay1Code As String, Stay2Code As String) As Boolean
        Try
            ' The cheap checks run first so the nested lookups below are reached only when all
            ' inputs are present.
            If PoleGndDiam <= 0 OrElse Stay1Code.Length = 0 OrElse Stay2Code.Length = 0 OrElse (PoleClass.Length <= 0 And PoleType.Length <= 0) Then Return False
            Dim stay1 As aStayItemFromDB
            Dim stay2 As aStayItemFromDB
            If Stay1Code.Length > 0 Then
                If TheModel.staysdb.Contains(Stay1Code) Then
                    stay1 = TheModel.staysdb.Item(Stay1Code)
                    If stay1.WireCode.Length > 0 Then
                        If Stay2Code.Length > 0 Then
                            If TheModel.staysdb.Contains(Stay2Code) Then
                                stay2 = TheModel.staysdb.Item(Stay2Code)
                                If stay2.WireCode.Length > 0 Then
                                    If PoleClass.Length <= 0 And PoleType.Length <= 0 Then Return False
                                    Return True
                                End If
                                Return False
                            End If
                            Return False
                        End If
                        Return False
                    End If
                    Return False
                End If
                Return False
            End If
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function


    ''' <summary>
    ''' Computes |cos(s1.1)·sin(s2.1)·sin(s1.2) + cos(s2.1)·sin(s1.1)·sin(s2.2)|, which is the
    ''' bracket both tensions are divided by in _3D_2staySolution. The 0.09 threshold sends
    ''' near-singular geometry, where small angle errors give huge tensions, to the 2D route. For
    ''' example, with Item1 0.5 and Item2 0.3 for both stays, each term is 0.124 and the sum 0.249
    ''' passes. With stay 2's Item2 at −0.3, the terms cancel to 0.
    ''' </summary>
    Private Function _3DValidityCheck1(stay1 As (Single, Single), stay2 As (Single, Single), dir1 As Single, dir2 As Single, TiploadDir As Single) As Boolean
        Dim dtest As Single = 0.09
        Try
            Dim dNumerator As Single = Math.Abs(
                  Math.Cos(stay1.Item1) * Math.Sin(stay2.Item1) * Math.Sin(stay1.Item2) +
                  Math.Cos(stay2.Item1) * Math.Sin(stay1.Item1) * Math.Sin(stay2.Item2))
            If dNumerator >= dtest Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rounds the directions to Int16, then finds each stay's difference from the tip-load
    ''' direction. The second value is 1 when stay 1's difference is larger and 2 otherwise,
    ''' including ties. A stay counts as matched when the tip direction plus its difference, wrapped
    ''' below 360, equals its own direction. An exception returns (False, 0).
    ''' </summary>
    Public Shared Function BalancedStays(dir1 As Single, dir2 As Single, tiploadDir As Single) As (Boolean, Short)
        Try
            Dim sd1 = Convert.ToInt16(dir1)
            Dim sd2 = Convert.ToInt16(dir2)
            Dim tP = Convert.ToInt16(tiploadDir)
            Dim Diff1 As Short = mGetDiff(sd1, tP)
            Dim Diff2 As Short = mGetDiff(sd2, tP)
            Dim which As Short = 0
            If Diff1 > Diff2 Then
                which = 1
            Else
                which = 2
            End If
            ' For example, if the difference is 90 for a tip load at 0, calc1 is 90, which matches
            ' a stay at 90 but not one at 270 with the same difference.
            Dim calc1 As Short = tP + Diff1
            If calc1 >= 360 Then calc1 -= 360
            Dim bal1 As Boolean
            If calc1 = sd1 Then
                bal1 = True
            Else
                bal1 = False
            End If
            Dim calc2 As Short = tP + Diff2
            If calc2 >= 360 Then calc2 -= 360
            Dim bal2 As Boolean
            If calc2 = sd2 Then
                bal2 = True
            Else
                bal2 = False
            End If
            ' This is an exclusive OR. It returns True when exactly one stay matched and False
            ' when both or neither did.
            If (bal1 And Not bal2) OrElse (Not bal1 And bal2) Then
                Return (True, which)
            Else
                Return (False, which)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return (False, 0)
        End Try
    End Function
    Private Function _3DValidityCheck1_future(stay1 As (Single, Single), stay2 As (Single, Single), dir1 As Single,
                                              dir2 As Single) As Boolean
        'this is from a pdf but does not work
        Try
            Dim rho As Single = Math.Cos(stay1.Item1) * Math.Sin(stay2.Item1) / (Math.Cos(stay2.Item1) * Math.Sin(stay1.Item1))
            Dim epsilon As Single = 0.1
            Dim centre As Single = rho * Math.Sin(stay1.Item2) / Math.Sin(stay2.Item2)
            If (rho - epsilon) / (1 + epsilon) <= centre AndAlso centre <= (1 + epsilon) / (1 / rho - epsilon) Then _
                Return True
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns a stay's plan direction, attachment height and ground angle into two angles in
    ''' radians, in the frame of the reversed tip load. They are returned as (beta, alpha) in that
    ''' order. Example: height 8, ground angle 45° and Diff 30° give alpha ≈ 0.464 and beta ≈ 0.659.
    ''' On an exception it shows a message and returns (0, 0).
    ''' </summary>
    Private Function GetAlphaBeta(StayDir As Single, AttHt As Single, AngleG As Single, Dir180 As Single, OtherStayDir As Single?) _
        As (Single, Single)
        Try
            Dim Diff = GetDiff(StayDir, Dir180)
            Dim h = AngleG
            Dim SlantHt As Single = AttHt
            ' The horizontal run from pole to anchor is height/tan(ground angle). Height 8 at 45°
            ' gives 8.
            Dim Run_xy As Double = SlantHt / Math.Tan(h / 180 * Math.PI)
            ' Splits the run into a component across the reference direction (8·sin30 = 4) and one
            ' along it (8·cos30 = 6.93).
            Dim ThisDist As Double = Run_xy * Math.Sin(Diff / 180 * Math.PI)
            Dim distance_Y_From_0 As Double = Run_xy * Math.Cos(Diff / 180 * Math.PI)
            ' Alpha = atan(4/8) ≈ 0.4636 rad in the example.
            Dim Alpha As Double = Math.Atan(Run_xy * Math.Sin(Diff / 180 * Math.PI) / SlantHt)
            ' Because sin(atan(a/b)) = a/√(a² + b²), this equals √(AttHt² + ThisDist²), or 8.944
            ' in the example. When Diff is 0, ThisDist and sin(Alpha) are both 0, so the result is
            ' NaN, and beta becomes NaN as well.
            Dim Distance_x_From_O = ThisDist / Math.Sin(Alpha)
            ' Beta = atan(6.93/8.944) ≈ 0.659 rad.
            Dim beta As Double = Math.Atan(distance_Y_From_0 / Distance_x_From_O)
            If OtherStayDir IsNot Nothing Then
                ' Adding 180 to Dir180 gets back the tip-load direction that BalancedStays
                ' expects.
                Dim Diff1 As Single = Dir180 + 180
                If Diff1 >= 360 Then Diff1 -= 360
                Dim res = BalancedStays(StayDir, OtherStayDir, Diff1).Item1
                ' When the two stays are not on opposite sides of the load, alpha is negated. This
                ' changes the sign of stay 2's sin(alpha) term in _3DValidityCheck1 and
                ' _3D_2staySolution.
                If Not res Then
                    Alpha *= -1
                End If
            End If
            Return (CSng(beta), CSng(Alpha))
        Catch ex As Exception
            MsgBox("Error in GetAB" & vbNewLine & ex.Message, MsgBoxStyle.Information, "Stays")
        End Try
    End Function

    ''' <summary>
    ''' Instance wrapper over mGetDiff.
    ''' </summary>
    Public Function GetDiff(dir1 As Single, dir2 As Single) As Single
        Return mGetDiff(dir1, dir2)
    End Function
    ''' <summary>
    ''' Shared wrapper over mGetDiff, for callers that have no instance.
    ''' </summary>
    Public Shared Function GetDiffEX(dir1 As Single, dir2 As Single) As Single
        Return mGetDiff(dir1, dir2)
    End Function

    ''' <summary>
    ''' Closed-form moment balance with shared denominator D, the bracket _3DValidityCheck1 tests.
    ''' T1 = Tipld·TipHt·cos(s2.1)·sin(s2.2)/(Att1·D), T2 =
    ''' Tipld·TipHt·cos(s1.1)·sin(s1.2)/(Att2·D), and the third value is their vertical sum. An
    ''' exception returns (0, 0, 0, False).
    ''' </summary>
    Private Function _3D_2staySolution(Tipld As Single, TipHt As Single, Att1 As Single, Ang1 As Single, Att2 As Single,
                                      Ang2 As Single, Stay1 As (Single, Single),
                                      Stay2 As (Single, Single)) As (Single, Single, Single, Boolean)
        Try
            'valid for 4 exercises in PnW-StayExercisesSept21 xlsx
            Debug.Print("load {0}", Tipld)
            Debug.Print("pole ht {0}", TipHt)
            Debug.Print("att ht 1 {0}", Att1)
            Debug.Print("att ht 2 {0}", Att2)
            Debug.Print("alpha1 {0}", Stay1.Item1)
            Debug.Print("beta1 {0}", Stay1.Item2)
            Debug.Print("alpha2 {0}", Stay2.Item1)
            Debug.Print("beta2 {0}", Stay2.Item2)

            Dim res1 = Tipld * TipHt * Math.Cos(Stay2.Item1) * Math.Sin(Stay2.Item2) /
                       (Att1 * (Math.Cos(Stay1.Item1) * Math.Sin(Stay2.Item1) * Math.Sin(Stay1.Item2) +
                           Math.Cos(Stay2.Item1) * Math.Sin(Stay1.Item1) * Math.Sin(Stay2.Item2)))
            ' VB evaluates * and / left to right, and this bracket equals D divided by sin(s2.1).
            ' The two sin(s2.1) factors cancel, leaving the T2 form given above.
            Dim res2 = Tipld * TipHt * Math.Cos(Stay1.Item1) / Math.Sin(Stay2.Item1) * Math.Sin(Stay1.Item2) /
                       (Att2 * (Math.Cos(Stay1.Item1) * Math.Sin(Stay1.Item2) +
                           Math.Sin(Stay1.Item1) / Math.Tan(Stay2.Item1) * Math.Sin(Stay2.Item2)))
            ' Vertical load is each tension times the sine of its ground angle in degrees, summed.
            Dim res3 = CSng(res1 * Sind(Ang1) + res2 * Sind(Ang2))
            Return (CSng(res1), CSng(res2), res3, True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function


    ''' <summary>
    ''' Converts degrees to radians and returns the sine as Single.
    ''' </summary>
    Private Function Sind(deg As Single) As Single
        Return CSng(Math.Sin(deg * Math.PI / 180))
    End Function
    ''' <summary>
    ''' Two stays whose directions differ by less than 12 degrees, as measured by mGetDiff, are
    ''' treated as a single stay.
    ''' </summary>
    Public Shared Function ThisIsReallyAsingleStayCase(Dir1 As Single, Dir2 As Single) As Boolean
        Dim Tolerance As Single = 12
        Try
            If mGetDiff(Dir1, Dir2) < Tolerance Then Return True Else Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    'Poles
    Public Sub AddPoleTypetoCollection(dr As DataRow, Coll1 As Collection, coll2 As Collection)
        ' Builds two StructParameters from one pole row and adds them under the row's code. On an
        ' unexpected error it shows a message and stops without adding the rest.
        Try
            ' Pass 1 sets the conversion flag to True and goes into Coll1. Pass 2 sets it to False
            ' and goes into coll2. The same code is the key in both collections.
            For i12 As Short = 1 To 2
                Dim mUseMetric As Boolean
                If i12 = 1 Then mUseMetric = True Else mUseMetric = False
                Dim aStructTypeItem As New modStructures.StructParameters

                aStructTypeItem.defLength = Conv_ft2m(dr.Item("deflength"), mUseMetric)
                aStructTypeItem.defSunk1 = Conv_ft2m(dr.Item("defsunk1"), mUseMetric)
                aStructTypeItem.defHeight = Conv_ft2m(dr.Item("defheight"), mUseMetric)
                aStructTypeItem.code = dr.Item("code")

                ' Optional numeric columns go through OKtoUse, so a blank or null value gives 0
                ' instead of a failed conversion.
                If OKtoUse(dr.Item("weightTotal")) Then
                    aStructTypeItem.weightTotal = Conv_lb2kg(dr.Item("weightTotal"), mUseMetric)
                Else
                    aStructTypeItem.weightTotal = 0
                End If
                If OKtoUse(dr.Item("limitnowind")) Then
                    aStructTypeItem.limitnowind = Conv_lbs2kN(dr.Item("limitnowind"), mUseMetric)
                Else
                    aStructTypeItem.limitnowind = 0
                End If
                If OKtoUse(dr.Item("limitwind1")) Then
                    aStructTypeItem.limitwind1 = Conv_lbs2kN(dr.Item("limitwind1"), mUseMetric)
                Else
                    aStructTypeItem.limitwind1 = 0
                End If
                If OKtoUse(dr.Item("limitwind2")) Then
                    aStructTypeItem.limitwind2 = Conv_lbs2kN(dr.Item("limitwind2"), mUseMetric)
                Else
                    aStructTypeItem.limitwind2 = 0
                End If
                If OKtoUse(dr.Item("limitultimate")) Then
                    aStructTypeItem.limitultimate = Conv_lbs2kN(dr.Item("limitultimate"), mUseMetric)
                Else
                    aStructTypeItem.limitultimate = 0
                End If
                If OKtoUse(dr.Item("limitultimatetrans")) Then
                    aStructTypeItem.limitTrans = Conv_lbs2kN(dr.Item("limitultimatetrans"), mUseMetric)
                Else
                    aStructTypeItem.limitTrans = 0
                End If
                If OKtoUse(dr.Item("limitdownult")) Then
                    aStructTypeItem.limitdownult = Conv_lbs2kN(dr.Item("limitdownult"), mUseMetric)
                Else
                    aStructTypeItem.limitdownult = 0
                End If
                ' A null geometry value defaults to True.
                If Not IsDBNull(dr.Item("geometry")) Then
                    aStructTypeItem.geometry = dr.Item("geometry")
                Else
                    aStructTypeItem.geometry = True
                End If
                If OKtoUse(dr.Item("setname")) Then aStructTypeItem.setName = dr.Item("setname") Else aStructTypeItem.setName = ""

                ' Each diameter has its own Try, so a missing column or bad value leaves that one
                ' field unset without dropping the row.
                Try
                    aStructTypeItem.diamAvLong = Conv_in2mm(dr.Item("diamavlong"), mUseMetric)
                Catch ex As Exception
                End Try
                Try
                    aStructTypeItem.diamAvTrans = Conv_in2mm(dr.Item("diamavtrans"), mUseMetric)
                Catch ex As Exception
                End Try
                Try
                    aStructTypeItem.diamButtLong = Conv_in2mm(dr.Item("diamButtLong"), mUseMetric)
                Catch ex As Exception
                End Try
                Try
                    aStructTypeItem.diamButtTrans = Conv_in2mm(dr.Item("diamButttrans"), mUseMetric)
                Catch ex As Exception
                End Try
                Try
                    aStructTypeItem.diamTipLong = Conv_in2mm(dr.Item("diamTipLong"), mUseMetric)
                Catch ex As Exception
                End Try
                Try
                    aStructTypeItem.diamGLLong = Conv_in2mm(dr.Item("diamGLLong"), mUseMetric)
                Catch ex As Exception
                End Try
                ' Older tables may not have a strgroup column, so it is checked for first. A value
                ' of 0 means no strength group, which GetThePoleModElast takes as "use the class".
                If dr.Table.Columns.Contains("strgroup") AndAlso OKtoUse(dr.Item("strgroup")) Then
                    aStructTypeItem.StrengthGroup = dr.Item("strgroup")
                Else
                    aStructTypeItem.StrengthGroup = 0
                End If
                ' A duplicate code makes Collection.Add throw an ArgumentException. The record is
                ' skipped for that collection, with a message unless the licence is a network one.
                Try
                    If i12 = 1 Then
                        Coll1.Add(aStructTypeItem, dr.Item("code"))
                    Else
                        coll2.Add(aStructTypeItem, dr.Item("code"))
                    End If
                Catch ex1 As ArgumentException
                    If Not IsAnetworkLicence Then MsgBox("Possible duplicate record in Poles database: " & dr.Item("code") & vbNewLine & "Record has been ignored", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)

                Catch ex As Exception
                    'switch to try/catch because if the key is a duplicate then the collection does not contain it and subsequent adds are ignored. 
                    ' ie if the second dup comes in after the first has been stopped and before re-entry then the collection stops taking on entries 
                    Debug.Print("duplicate? key {0} i12 {1}", dr.Item("code"), i12)
                    If Not IsAnetworkLicence Then MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
                End Try
            Next i12

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only for a non-null value whose text is not blank, so "  " gives False. Nothing
    ''' would throw on ToString.
    ''' </summary>
    Private Function OKtoUse(o As Object) As Boolean
        If Not IsDBNull(o) AndAlso o.ToString.Trim.Length > 0 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Sorts rows by code, skips blank codes with a message, and adds the rest through
    ''' AddPoleTypetoCollection. Returns True even when rows were skipped, and also for an empty
    ''' table. Returns False only on an exception.
    ''' </summary>
    Public Function LoadStructuresEX(dTable As DataTable, Coll1 As Collection, Coll2 As Collection) As Boolean
        Dim dr As DataRow = Nothing
        Dim dv As New DataView
        Try
            If dTable.Rows.Count > 0 Then
                dv.Table = dTable
                ' ToTable produces a sorted copy, so the source table's row order is not changed.
                dv.Sort = "code"
                For Each dr In dv.ToTable.Rows
                    If dr.Item("code").ToString.Trim.Length = 0 Then
                        MsgBox("There is a blank entry in the Poles database.", MsgBoxStyle.Information, "Load poles")
                        Continue For
                    End If
                    AddPoleTypetoCollection(dr, Coll1, Coll2)
                Next
            End If
            Return True
        Catch ex As InvalidCastException
            ' A cast error reports the code of the row being processed.
            MsgBox(dr.Item("code") & vbNewLine & "There may be an error in the Poles database. Please check.", MsgBoxStyle.Information, "Load Poles")
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the field's raw value when the column exists and holds non-empty text. Otherwise it
    ''' tries Defv if given, then 0 if Numerical, then False if isBoolean, then "". For example, a
    ''' blank "drag" with Defv "1" returns the string "1". Numerical is checked before isBoolean.
    ''' </summary>
    Public Shared Function OptField(dt0 As DataTable, dr0 As DataRow, sField As String, Optional Numerical As Boolean = False, Optional isBoolean As Boolean = False, Optional Defv As Object = Nothing) As Object
        Try
            Dim RetrunVal As Object
            If dt0.Columns.Contains(sField) AndAlso Not IsDBNull(dr0.Item(sField)) AndAlso dr0.Item(sField).ToString.Length > 0 Then
                RetrunVal = dr0.Item(sField)
            ElseIf Not IsNothing(Defv) Then
                RetrunVal = Defv
            ElseIf Numerical Then
                RetrunVal = 0
            ElseIf isBoolean Then
                RetrunVal = False
            Else
                RetrunVal = ""
            End If
            Return RetrunVal
        Catch ex As Exception
            ' On an exception, any non-numerical call gets "", including Boolean ones.
            If Numerical Then Return 0 Else Return ""
        End Try
    End Function
    'Stays
    Public Function mWorkingSetList() As List(Of String)
        ' Builds a list of distinct set names from every table with a setname column, in both the
        ' main database and the custom pole file. Blank, "0" and case-insensitive repeats are
        ' skipped. Any failure, such as a missing custom file, returns Nothing instead of a
        ' partial list.
        Try
            Dim Retlist As New List(Of String)
            Dim dr As DataRow
            Dim dsXML As DataSet

            Dim DBTable As DataTable
            Dim dbaPath As String
            Dim strsetname As String

            Dim dv As New DataView

            Dim xlp() = {TheModel.PnWDB, GetCustomPoleDBpath()}
            Dim xmlr As Xml.XmlReader
            For Each dbaPath In xlp
                xmlr = Xml.XmlReader.Create(dbaPath, New Xml.XmlReaderSettings)
                dsXML = New DataSet
                dsXML.ReadXml(xmlr)
                xmlr.Close()

                For Each DBTable In dsXML.Tables

                    If DBTable.Columns.Contains("setname") Then
                        'this was to get out the setnames in the files and make a list of them so I should only get the setnames that are
                        'in stays and constructions/poles...

                        dv.Table = DBTable
                        ' ToTable(True, "setname") keeps one row per distinct setname value.
                        DBTable = dv.ToTable(True, "setname")

                        For Each dr In DBTable.Rows
                            If Not IsDBNull(dr("setname")) Then
                                strsetname = dr("setname").ToString.Trim
                                ' The comparison ignores case, so the first spelling seen is the
                                ' one kept.
                                If strsetname <> "" And strsetname <> "0" And Not Retlist.Contains(strsetname, StringComparer.OrdinalIgnoreCase) Then Retlist.Add(strsetname)
                            End If
                        Next
                    End If

                Next
            Next
            Return Retlist
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
#Region "load DBs"
    ''' <summary>
    ''' Reads the custom pole file, loads its "poles-temp" table into StructuresDB_temp and
    ''' StructuresDB_temp_orig, and keeps a copy of the table in modDBs. A missing file or table is
    ''' reported in a message.
    ''' </summary>
    Public Sub LoadInTempPoleTable()
        Try
            Dim ds0 As New DataSet
            Dim strCustompath = GetCustomPoleDBpath()

            Dim xmlr = Xml.XmlReader.Create(strCustompath, New Xml.XmlReaderSettings)
            ds0.ReadXml(xmlr)
            xmlr.Close()
            LoadStructuresEX(ds0.Tables("poles-temp"), StructuresDB_temp, StructuresDB_temp_orig)
            ' The copy is stored so the module table does not stay tied to ds0.
            modDBs.Poles_table_temp = ds0.Tables("poles-temp").Copy
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Holds the dataset from the last call to LoadDBsfromXML.
    ''' </summary>
    Friend dsMaster As DataSet
    ''' <summary>
    ''' Gets the source dataset and fills the collections from it. Any exception is swallowed and
    ''' the function returns False.
    ''' </summary>
    Public Function LoadDBsfromXML(Optional UsedInWinFormInitialFlag As Boolean = False) As Boolean
        Try
            dsMaster = GetDatasetFromSource()

            Dim res = LoadTablesFromDataset(dsMaster)
            Return res
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Licence type 6 reads through SQL; anything else reads the XML file at pnwdb. A copy is
    ''' returned. If the SQL load returns Nothing, Copy throws, and with no Try here the exception
    ''' goes to the caller.
    ''' </summary>
    Public Function GetDatasetFromSource() As DataSet
        'called from here and from form_load of Nexus
        Dim dsXML As DataSet
        If GetPnWOptEX("misc", "licencetype", 0) = 6 Then 'SQL
            dsXML = LoadDBsfromSQL()
        Else 'xml
            dsXML = New DataSet
            Dim xmlr As Xml.XmlReader = Xml.XmlReader.Create(TheModel.pnwdb, New Xml.XmlReaderSettings)
            dsXML.ReadXml(xmlr)
            xmlr.Close()
        End If
        Return dsXML.Copy
    End Function
    Public UsedIn As Boolean = False
    ''' <summary>
    ''' Fills conductors, plant and constructions, then temp poles, wire files, stays, structures,
    ''' species and soil types, and finally keeps a copy of the conductor table.
    ''' </summary>
    Private Function LoadTablesFromDataset(SrcSet As DataSet) As Boolean
        Dim dv As New DataView
        Dim dr As DataRow
        Dim Pl As New modStructures.aPlant
        Dim res As Boolean
        Dim ds11 As DataSet
        Try
            ds11 = SrcSet
            Try
                If ds11.Tables.Contains("conduct") Then
                    ' Conductors load first because LoadWireFilesData, which runs later, adds only
                    ' codes that are not already in CondDB.
                    PutCondsIntoCollections(ds11.Tables("conduct"), CondDB, CondDB_orig)
                Else
                    MsgBox("Warning - database file contains no conductor information", MsgBoxStyle.Critical, "API")
                    res = False
                End If
            Catch ex As Exception
                MsgBox("Error loading conductors." & vbNewLine & ex.Message, MsgBoxStyle.Information, "Database")
            End Try
            Try
                ' Plant rows are sorted by code and rows with a blank code are ignored. Required
                ' columns such as weight and attachHt are read directly, so a missing one ends
                ' plant loading through the outer Catch.
                If ds11.Tables.Contains("polemountedplant") AndAlso ds11.Tables("polemountedplant").Rows.Count > 0 Then
                    dv.Table = ds11.Tables("polemountedplant")
                    dv.Sort = "code"
                    For Each dr In dv.ToTable.Rows
                        Pl = New modStructures.aPlant
                        If Not IsDBNull(dr.Item("code")) AndAlso dr.Item("code").ToString.Length > 0 Then

                            Pl.code = dr.Item("code")
                            Pl.weight = dr.Item("weight")
                            Pl.attachHt = dr.Item("attachHt")
                            Pl.Offset = dr.Item("Offset")
                            Pl.orientation = dr.Item("orientation")
                            Pl.areaFace = dr.Item("areaFace")
                            Pl.areaSide = dr.Item("areaSide")

                            If OKtoUse(dr.Item("force")) Then Pl.force = dr.Item("force")
                            If OKtoUse(dr.Item("calcType")) Then Pl.calcType = dr.Item("calcType")
                            If OKtoUse(dr.Item("force1")) Then Pl.force1 = dr.Item("force1")
                            If OKtoUse(dr.Item("nwforce")) Then Pl.nwforce = dr.Item("nwforce")
                            If OKtoUse(dr.Item("dforce")) Then Pl.dforce = dr.Item("dforce")
                            If OKtoUse(dr.Item("setName")) Then Pl.setName = dr.Item("setName")

                            Try
                                PlantDB.Add(Pl, dr.Item("code"))
                            Catch ex As Exception
                                If Not IsAnetworkLicence Then MsgBox(ex.Message, MsgBoxStyle.Information, "Load Plant")
                                Continue For
                            End Try
                        End If
                    Next
                End If
            Catch ex As Exception
                res = False
                If Not IsAnetworkLicence Then MsgBox(ex.Message, MsgBoxStyle.Information, "Load Plant")
            End Try
            Try
                dv.Table = ds11.Tables("Constructions")
                dv.Sort = "code"
                Constructions_table = dv.ToTable.Copy
                If ds11.Tables.Contains("Constructions") AndAlso ds11.Tables("Constructions").Rows.Count > 0 Then


                    For Each dr In dv.ToTable.Rows
                        If Not IsDBNull(dr.Item("code")) AndAlso dr.Item("code").ToString.Length > 0 Then ' was stopping when code is numeric.... trap every column I used numerical
                            Dim aConstr As New modStructures.aConstr
                            aConstr.code = dr.Item("code")
                            ' OptField fills optional columns. Numeric ones default to 0 and the
                            ' rest to "".
                            aConstr.description = OptField(ds11.Tables("Constructions"), dr, "description")
                            aConstr.refDefault = OptField(ds11.Tables("Constructions"), dr, "refDefault", True)
                            aConstr.refDBT = OptField(ds11.Tables("Constructions"), dr, "refDBT", True)
                            aConstr.refDBSCct = OptField(ds11.Tables("Constructions"), dr, "refDBSCct", True)
                            aConstr.refDNomHt = OptField(ds11.Tables("Constructions"), dr, "refDNomHt", True)
                            aConstr.nomVoltLL = OptField(ds11.Tables("Constructions"), dr, "nomVoltLL", True)
                            aConstr.nomVoltLG = OptField(ds11.Tables("Constructions"), dr, "nomVoltLG", True)
                            aConstr.attachHt = OptField(ds11.Tables("Constructions"), dr, "attachHt")
                            aConstr.attachOutreach = OptField(ds11.Tables("Constructions"), dr, "attachOutreach")
                            aConstr.weight = OptField(ds11.Tables("Constructions"), dr, "weight", True)
                            aConstr.setName = OptField(ds11.Tables("Constructions"), dr, "setName")
                            aConstr.filename = OptField(ds11.Tables("Constructions"), dr, "filename")


                            Dim aUntypedField = dr.Item("Favourite")

                            ' Favourite accepts "True" or "False" in any case through
                            ' Boolean.TryParse, or "YES" or "Y" exactly as written; anything else
                            ' gives False. The TryParse output argument is a literal, so only its
                            ' success is used and the value is read again with CType.
                            If Boolean.TryParse(aUntypedField.ToString, False) Then
                                aConstr.Favourite = CType(dr.Item("Favourite"), Boolean)
                            Else
                                If aUntypedField.ToString = "YES" Or aUntypedField.ToString = "Y" Then
                                    aConstr.Favourite = True
                                Else aConstr.Favourite = False
                                End If
                            End If

                            Try
                                ConstrDB.Add(aConstr, dr.Item("code"))
                            Catch ex As Exception
                                If Not IsAnetworkLicence Then MsgBox("Error loading constructions" & vbNewLine & ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
                                Continue For
                            End Try
                        End If
                    Next
                End If
            Catch ex As Exception
                res = False
                MsgBox(ex.Message, MsgBoxStyle.Information, "Load Constructions")
            End Try
            ' These loaders run after the collections above, in this order: temp poles, wire
            ' files, stays, structures, species, then soil types.
            LoadInTempPoleTable()
            LoadWireFilesData()

            ' Each of these assignments replaces res, so the value returned is the one from
            ' LoadSpeciesTable.
            res = LoadStaysTable(ds11)

            res = LoadStructuresTable(ds11)

            res = LoadSpeciesTable(ds11)

            LoadInSoilTypes(ds11)

            ' Without a "conduct" table this Copy throws, and the function returns False through
            ' the general Catch after everything else has loaded.
            CondTable_orig = ds11.Tables("conduct").Copy
            Return res
        Catch ex As IO.FileNotFoundException
            MsgBox("Database file is not found", MsgBoxStyle.Critical, "Poles 'n' Wires")
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load database")
            Return False
        End Try
    End Function
    'UsedIn Nexus only
    Public Shared Sub PutCondsIntoCollections(SrcDT As DataTable, ByRef convertedColl As Collection, ByRef OriginalColl As Collection)
        ' For each conductor row, builds one item with its values passed through the
        ' unit-conversion functions and one with raw column values. The converted item goes into
        ' convertedColl and the raw one into OriginalColl, both keyed by code.
        Try
            Dim dv As New DataView
            dv.Table = SrcDT
            dv.Sort = "code"
            For Each dr As DataRow In dv.ToTable.Rows
                Dim cde As String = ""
                ' Rows with a blank code are reported and skipped.
                If dr.Item("code").ToString.Trim.Length = 0 Then
                    MsgBox("There is a blank entry in the Conductor database.", MsgBoxStyle.Information, "Load conductors")
                    Continue For
                End If

                Dim convItem As New CondParameters
                convItem.Code = dr.Item("code")
                cde = convItem.Code

                convItem.CSA = Conv_in22mm2(dr.Item("csa_mm2"))
                convItem.ExpCoeff = Conv_perF2perC(dr.Item("expcoeff__C"))
                convItem.ModElast = Conv_psi2pa(dr.Item("modelast_Gpa"))
                convItem.Mass = Conv_lbsp10002kgpm(dr.Item("mass_kg_m"))
                ' InitMass and InitDiam start equal to Mass and Diam. mActTensCalc uses InitMass
                ' for the reference loading state.
                convItem.InitMass = convItem.Mass
                convItem.Diam = Conv_in2mm(dr.Item("nomdia_mm"), True)
                convItem.InitDiam = convItem.Diam
                convItem.CBL = Conv_lbs2kN(dr.Item("CBL_kn"), True)
                convItem.Name1 = dr.Item("name1")
                convItem.Name2 = OptField(dr.Table, dr, "name2")
                convItem.Insulation = OptField(dr.Table, dr, "insulation")
                convItem.Material = OptField(dr.Table, dr, "material")
                convItem.NumStrands = OptField(dr.Table, dr, "strands", True)

                convItem.StrandDiam = OptField(dr.Table, dr, "strdia_mm", True)
                ' A blank drag value becomes "1".
                convItem.Drag = OptField(dr.Table, dr, "drag", True, , "1")

                ' A null or blank staywire value becomes False.
                If Not IsDBNull(dr.Item("staywire")) AndAlso dr.Item("staywire").ToString.Length > 0 Then
                    convItem.Staywire = dr.Item("staywire")
                Else
                    convItem.Staywire = False
                End If
                convItem.TempCoeff = OptField(dr.Table, dr, "TempCoef", True)
                convItem.Resistance = OptField(dr.Table, dr, "Resistance", True)
                convItem.SetName = OptField(dr.Table, dr, "setname", True)
                convItem.Bundled = dr.Item("bundled")

                Dim nonCOnvitem As New CondParameters
                nonCOnvitem.CSA = dr.Item("csa_mm2")
                nonCOnvitem.ExpCoeff = dr.Item("expcoeff__C")
                nonCOnvitem.ModElast = dr.Item("modelast_Gpa")
                nonCOnvitem.Mass = dr.Item("mass_kg_m")
                nonCOnvitem.InitMass = nonCOnvitem.Mass
                nonCOnvitem.Diam = dr.Item("nomdia_mm")
                nonCOnvitem.InitDiam = nonCOnvitem.Diam
                nonCOnvitem.CBL = dr.Item("CBL_kn")
                nonCOnvitem.Code = dr.Item("code")
                nonCOnvitem.Name1 = dr.Item("name1")
                nonCOnvitem.Name2 = OptField(dr.Table, dr, "name2")
                nonCOnvitem.Insulation = OptField(dr.Table, dr, "insulation")
                nonCOnvitem.Material = OptField(dr.Table, dr, "material")
                nonCOnvitem.NumStrands = OptField(dr.Table, dr, "strands", True)
                nonCOnvitem.StrandDiam = OptField(dr.Table, dr, "strdia_mm", True)
                nonCOnvitem.Drag = OptField(dr.Table, dr, "drag", True, , "1")

                If Not IsDBNull(dr.Item("staywire")) AndAlso dr.Item("staywire").ToString.Length > 0 Then
                    nonCOnvitem.Staywire = dr.Item("staywire")
                Else
                    nonCOnvitem.Staywire = False
                End If
                nonCOnvitem.TempCoeff = OptField(dr.Table, dr, "TempCoef", True)
                nonCOnvitem.Resistance = OptField(dr.Table, dr, "Resistance", True)
                nonCOnvitem.SetName = OptField(dr.Table, dr, "setname", True)
                nonCOnvitem.Bundled = dr.Item("bundled")
                'CondDB_orig are options not converted from SI so use the nonconv item
                Try
                    ' The converted item is added first. If the second Add fails, the converted
                    ' item stays and OriginalColl lacks that code. OriginalColl may be Nothing, in
                    ' which case it is skipped.
                    convertedColl.Add(convItem, cde)
                    If Not IsNothing(OriginalColl) Then OriginalColl.Add(nonCOnvitem, cde)
                Catch ex As DuplicateNameException
                    If IsAnetworkLicence Then

                    Else
                        MsgBox("(2) Error loading conductor " & cde & vbNewLine & ex.Message, MsgBoxStyle.Information, "Database")
                    End If
                    Continue For
                Catch ex As Exception
                    If IsAnetworkLicence Then

                    Else
                        MsgBox("(1) Error loading conductor " & cde & vbNewLine & ex.Message, MsgBoxStyle.Information, "Database")
                    End If
                    Continue For
                End Try
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' SQLconnect reads all the tables. On an exception it shows a message and returns Nothing,
    ''' which then makes GetDatasetFromSource's Copy throw.
    ''' </summary>
    Private Function LoadDBsfromSQL() As DataSet
        Try
            Dim conobj As New SQLconnect.SQLconnect
            Dim dSet = conobj.ReadTableTables
            conobj = Nothing
            Return dSet

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Always leaves Soil_table set: a copy of SoilConditions, or an empty table.
    ''' </summary>
    Private Sub LoadInSoilTypes(ds11 As DataSet)
        Try
            If ds11.Tables.Contains("SoilConditions") Then
                Soil_table = ds11.Tables("SoilConditions").Copy
            Else
                Soil_table = New DataTable
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load Soil types")
        End Try
    End Sub
    ''' <summary>
    ''' Skips stay rows with a blank code; desc, setName and wire default to "". A duplicate code
    ''' makes StaysDB.Add throw into the outer Catch, so loading stops at that row and the function
    ''' returns False.
    ''' </summary>
    Private Function LoadStaysTable(ds11 As DataSet) As Boolean
        Dim dr As DataRow
        Dim dv As New DataView

        Try
            If ds11.Tables.Contains("stays") AndAlso ds11.Tables("stays").Rows.Count > 0 Then
                dv.Table = ds11.Tables("stays")
                dv.Sort = "code"
                For Each dr In dv.ToTable.Rows
                    Dim ast As New modStructures.aStayItemFromDB
                    If Not IsDBNull(dr.Item("code")) AndAlso dr.Item("code").ToString.Length > 0 Then
                        ast.code = dr.Item("code")
                        ast.strength = Conv_lbs2kN(dr.Item("strength"), True)
                        Try
                            ast.desc = OptField(ds11.Tables("stays"), dr, "desc", , , "")
                            ast.setName = OptField(ds11.Tables("stays"), dr, "setName", , , "")
                            ' The wire column becomes WireCode, which DoA2Dcalc and
                            ' DoWeHaveWhatWeNeedFor2Dcalc use to find the stay's conductor.
                            ast.WireCode = OptField(ds11.Tables("stays"), dr, "wire", , , "")

                        Catch ex As Exception

                        End Try
                        StaysDB.Add(ast, dr.Item("code"))
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load Stays")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Poles_table and PolesTableExists are set only when the table has rows. LoadStructuresEX is
    ''' always called, so a missing table returns False through its Catch. An exception here shows a
    ''' message and returns False.
    ''' </summary>
    Private Function LoadStructuresTable(ds11 As DataSet) As Boolean
        Try
            If ds11.Tables.Contains("structures1") AndAlso ds11.Tables("structures1").Rows.Count > 0 Then
                Poles_table = ds11.Tables("structures1").Copy
                TheModel.PolesTableExists = True

            End If
            Return LoadStructuresEX(ds11.Tables("structures1"), StructuresDB, StructuresDB_orig)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Runs only in stress-strain mode. It reads wirefilesdata.xml from the folder of the "dbpath"
    ''' option, drops duplicate rows, and adds each conductor not already in CondDB to both CondDB
    ''' (converted) and CondDB_orig (raw).
    ''' </summary>
    Private Sub LoadWireFilesData()
        Try
            If StressStrain Then
                Dim ds11 As New DataSet
                Dim dbAsPath As String
                dbAsPath = CStr(CType(Options, Dictionary(Of String, Object)).Item("dbpath"))
                dbAsPath = System.IO.Path.GetDirectoryName(dbAsPath)
                ds11.ReadXml(dbAsPath & "\wirefilesdata.xml")
                Dim dvw As New DataView
                dvw.Table = ds11.Tables("conductors")
                Dim dt As New DataTable
                ' ToTable(True) with no column list keeps all columns but drops rows that are
                ' identical in every column.
                dt = dvw.ToTable(True) 'all columns
                TheModel.WireFiles = dt.Copy
                ' If duplicates were dropped, the file is written again with its schema, so the
                ' next load reads the reduced set.
                If TheModel.WireFiles.Rows.Count < ds11.Tables("conductors").Rows.Count Then
                    TheModel.WireFiles.WriteXml(dbAsPath & "\wirefilesdata.xml", XmlWriteMode.WriteSchema)

                End If
                For Each dr As DataRow In dt.Rows
                    Dim cd As String
                    If dr.Item("ConcantenatedConductorName").ToString.Trim.Length = 0 Then
                        MsgBox("There is a blank entry in the Conductor database.", MsgBoxStyle.Information, "Load conductors")
                        Continue For
                    End If
                    cd = CStr(dr.Item("ConcantenatedConductorName"))
                    ' Codes already loaded from the main conductor table take precedence over
                    ' wire-file entries with the same name.
                    If Not CondDB.Contains(cd) Then
                        Dim convItem As New CondParameters()
                        convItem.CSA = Conv_in22mm2(dr.Item("TotalArea_in2"))
                        convItem.Mass = Conv_lbsp10002kgpm(dr.Item("TotalNominalWeight_lbpkft"))
                        convItem.InitMass = convItem.Mass
                        convItem.Diam = Conv_in2mm(dr.Item("NominalOd_in"), True)
                        convItem.InitDiam = convItem.Diam
                        convItem.CBL = Conv_lbs2kN(dr.Item("TotalRTS_lbf"), True)
                        convItem.Code = dr.Item("ConcantenatedConductorName")
                        convItem.Name1 = dr.Item("ConcantenatedConductorName")
                        convItem.Material = OptField(dr.Table, dr, "Conductor")
                        convItem.NumStrands = OptField(dr.Table, dr, "strands", True)
                        convItem.StrandDiam = OptField(dr.Table, dr, "strdia_mm", True)
                        convItem.Drag = OptField(dr.Table, dr, "drag", True, , "1")
                        convItem.Staywire = OptField(dr.Table, dr, "staywire", , True)
                        convItem.TempCoeff = OptField(dr.Table, dr, "CoefThermalResistance_alfa_20C", True)
                        convItem.Resistance = OptField(dr.Table, dr, "Resistance", True)
                        convItem.SetName = OptField(dr.Table, dr, "setname", True)
                        CondDB.Add(convItem, convItem.Code)

                        Dim convItem2 As New CondParameters
                        convItem2.CSA = dr.Item("TotalArea_in2")
                        convItem2.Mass = dr.Item("TotalNominalWeight_lbpkft")
                        convItem2.InitMass = convItem2.Mass
                        convItem2.Diam = dr.Item("NominalOd_in")
                        convItem2.InitDiam = convItem2.Diam
                        convItem2.CBL = dr.Item("TotalRTS_lbf")
                        convItem2.Code = dr.Item("ConcantenatedConductorName")
                        convItem2.Name1 = dr.Item("ConcantenatedConductorName")
                        convItem2.Material = OptField(dr.Table, dr, "Conductor")
                        convItem2.NumStrands = OptField(dr.Table, dr, "strands", True)
                        convItem2.StrandDiam = OptField(dr.Table, dr, "strdia_mm", True)
                        convItem2.Drag = OptField(dr.Table, dr, "drag", True, , "1")
                        convItem2.Staywire = OptField(dr.Table, dr, "staywire", , True)
                        convItem2.TempCoeff = OptField(dr.Table, dr, "CoefThermalResistance_alfa_20C", True)
                        convItem2.Resistance = OptField(dr.Table, dr, "Resistance", True)
                        convItem2.SetName = OptField(dr.Table, dr, "setname", True)
                        CondDB_orig.Add(convItem2, convItem2.Code)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load wire files data")
        End Try
    End Sub

    ''' <summary>
    ''' Loads species from the "poles" table, keyed by code. A failed add is reported unless the
    ''' licence is a network one. A missing table returns True with nothing loaded.
    ''' </summary>
    Private Function LoadSpeciesTable(ds11 As DataSet) As Boolean
        Dim dv As New DataView
        Dim dr As DataRow

        Try
            If ds11.Tables.Contains("poles") AndAlso ds11.Tables("poles").Rows.Count > 0 Then
                dv.Table = ds11.Tables("poles")
                dv.Sort = "code"
                For Each dr In dv.ToTable.Rows
                    Dim psp As New modStructures.aSpecies
                    ' Appending "" turns a DBNull description into an empty string.
                    psp.Desc = dr.Item("desc") & ""

                    psp.MOR = TxtToSingle(dr.Item("mor"))
                    psp.MSF_no_wind = TxtToSingle(dr.Item("msf no w"))
                    psp.MSF_wind = TxtToSingle(dr.Item("msf w"))
                    psp.Code = dr.Item("code")

                    ' The optional fields share one Try, so the first field that fails leaves it
                    ' and all later ones at their defaults.
                    Try
                        psp.fb = OptField(ds11.Tables("poles"), dr, "fb", True)

                        psp.fc = OptField(ds11.Tables("poles"), dr, "fc", True)
                        psp.gammat = OptField(ds11.Tables("poles"), dr, "gammat", True)
                        psp.rhoc = OptField(ds11.Tables("poles"), dr, "rhoc", True)
                        psp.fs = OptField(ds11.Tables("poles"), dr, "fs", True)
                        psp.midtaper = OptField(ds11.Tables("poles"), dr, "midtaper", True)
                        psp.diamtaper = OptField(ds11.Tables("poles"), dr, "diamtaper", True)
                        psp.Softwood = OptField(ds11.Tables("poles"), dr, "softwood", , True)
                        psp.StrengthGroup = OptField(ds11.Tables("poles"), dr, "strengthgroup", True)
                        psp.ModElast = OptField(ds11.Tables("poles"), dr, "modelast", True)
                    Catch ex As Exception

                    End Try

                    Try
                        ' GetThePoleModElast looks up these entries by "S" plus the strength
                        ' group, or by the pole class.
                        SpeciesDB.Add(psp, dr.Item("code"))
                    Catch ex As Exception
                        If Not IsAnetworkLicence Then MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)

                    End Try
                Next
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load Species")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' DBNull or empty text gives 0. Non-numeric text makes CSng throw, and after the message the
    ''' function returns 0.
    ''' </summary>
    Private Function TxtToSingle(tb As Object) As Single
        Try
            If Not IsDBNull(tb) AndAlso tb.ToString.Length > 0 Then
                Return CSng(tb)
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "TxtToSingle")

        End Try
    End Function

    ''' <summary>
    ''' Scans StructuresDB, which is 1-based, for the row's code and returns False with no change if
    ''' it is found. Otherwise it adds the row to both collections, tells the user, and appends the
    ''' row to Poles_table. If dr already belongs to another table, Rows.Add throws after the
    ''' collections have changed, and the function returns False.
    ''' </summary>
    Public Function AddPoleTypeIfNotThere(dr As DataRow) As Boolean
        'unlike my own custom poles, PoleFilesDB items are structures and not structure
        Dim aStruct As modStructures.StructParameters
        Try

            For i1 As Short = 1 To StructuresDB.Count
                aStruct = CType(StructuresDB.Item(i1), StructParameters)
                If aStruct.code = dr.Item("code") Then Return False
            Next i1
            AddPoleTypetoCollection(dr, StructuresDB, StructuresDB_orig)
            MsgBox("Pole Type " & dr.Item("code") & " was added to the database" & vbNewLine &
                   "for this instance of Poles 'n' Wires",
                   MsgBoxStyle.Information, "Open")
            Poles_table.Rows.Add(dr)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a new row of dt from the structure that GetPoleStructure finds. The row is not added
    ''' to dt, so the caller must add it. dt must already have every column set here. Transverse
    ''' diameters are not written.
    ''' </summary>
    Public Function RetrievePoleTypeFromCollection(dt As DataTable, type1 As String) As DataRow 'fresh table
        Dim drnew As DataRow = dt.NewRow
        Try
            Dim dsrepPole As modStructures.StructParameters
            Dim STRUCTURESDB_res = GetPoleStructure(type1, False)
            If Not IsNothing(STRUCTURESDB_res) Then

                dsrepPole = STRUCTURESDB_res.Item1.Value

                drnew.Item("deflength") = dsrepPole.defLength
                drnew.Item("defsunk1") = dsrepPole.defSunk1
                drnew.Item("defheight") = dsrepPole.defHeight
                drnew.Item("code") = dsrepPole.code
                drnew.Item("weightTotal") = dsrepPole.weightTotal
                drnew.Item("limitnowind") = dsrepPole.limitnowind
                drnew.Item("limitwind1") = dsrepPole.limitwind1
                drnew.Item("limitwind2") = dsrepPole.limitwind2
                drnew.Item("limitultimate") = dsrepPole.limitultimate
                drnew.Item("limitultimatetrans") = dsrepPole.limitTrans
                drnew.Item("limitdownult") = dsrepPole.limitdownult
                drnew.Item("geometry") = dsrepPole.geometry
                drnew.Item("setname") = dsrepPole.setName
                drnew.Item("diamavlong") = dsrepPole.diamAvLong
                drnew.Item("diamButtLong") = dsrepPole.diamButtLong
                drnew.Item("diamTipLong") = dsrepPole.diamTipLong
                drnew.Item("diamGLLong") = dsrepPole.diamGLLong
                Return drnew
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds a pole type to the permanent collections and main database file, or to the temp
    ''' collections and custom pole file. If the code already exists, the user is asked to confirm
    ''' replacement. Returns True only when the add and the file write both succeed.
    ''' </summary>
    Public Function mAddPole2DB(aPole As Dictionary(Of String, String), Permanent As Boolean, Optional StrengthGroup As Short = 0) As Boolean 'aStructParameters structure and the Dictionary come from SnWForm

        Try
            'This code  allows me to run this routine from the APIcommon routine and avoid cyclic references
            'used in PoleSnW only

            'this routine adds the pole type to the collection
            Dim aStructure As modStructures.StructParameters = ChangePoleDictToStructure(aPole)

            Dim code As String = aStructure.code
            If Permanent Then
                If StructuresDB.Contains(code) Then
                    Dim mbr = MsgBox("Database contains record " & code & vbNewLine _
                                     & "Click Yes to replace or" & vbNewLine _
                                     & "No to retain existing record", MsgBoxStyle.YesNoCancel)
                    ' No or Cancel exits, returning False.
                    If mbr <> MsgBoxResult.Yes Then
                        Exit Function
                    Else

                        ' The old entry is removed before the add because Collection.Add rejects
                        ' an existing key. The file record is deleted so the new row does not
                        ' appear twice.
                        StructuresDB.Remove(code)

                        DeleteRecordFromXMLfile("structures1", code)
                        StructuresDB_orig.Remove(code)
                        Return AddAPoleTypePerm(aPole, aStructure)

                    End If
                Else

                    Return AddAPoleTypePerm(aPole, aStructure)

                End If
            Else 'temp DB
                If StructuresDB_temp.Contains(code) Then
                    Dim mbr = MsgBox("Database contains record " & code & vbNewLine _
                                     & "Click Yes to replace or" & vbNewLine _
                                     & "No to retain existing record", MsgBoxStyle.YesNoCancel)
                    If mbr <> MsgBoxResult.Yes Then
                        Exit Function
                    Else

                        StructuresDB_temp.Remove(code)

                        DeleteRecordFromXMLfile("poles-temp", code, False)
                        StructuresDB_temp_orig.Remove(code)
                        Return AddAPoleTypeTemp(aPole, aStructure)

                    End If
                Else

                    Return AddAPoleTypeTemp(aPole, aStructure)

                End If
            End If

            Exit Function

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds the same structure to both temp collections and then appends the dictionary to the
    ''' custom pole file.
    ''' </summary>
    Private Function AddAPoleTypeTemp(aPole As Dictionary(Of String, String), aStructure As modStructures.StructParameters) As Boolean 'add to working dbs and convert from dictionary to structure
        Try


            StructuresDB_temp.Add(aStructure, aStructure.code)
            StructuresDB_temp_orig.Add(aStructure, aStructure.code)
            Return AddPoleToXMLfile(aPole, False)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds the same structure to both permanent collections and then appends the dictionary to the
    ''' main database file.
    ''' </summary>
    Private Function AddAPoleTypePerm(aPole As Dictionary(Of String, String), aStructure As modStructures.StructParameters) As Boolean 'add to working dbs and convert from dictionary to structure
        Try


            StructuresDB.Add(aStructure, aStructure.code)
            StructuresDB_orig.Add(aStructure, aStructure.code)
            Return AddPoleToXMLfile(aPole, True)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts the form's string dictionary into StructParameters. The string values are converted
    ''' to the field types without an explicit cast. Any missing key throws KeyNotFoundException,
    ''' and after the message the structure returned has no assigned values.
    ''' </summary>
    Private Function ChangePoleDictToStructure(aPole As Dictionary(Of String, String)) As modStructures.StructParameters
        'used also by form.vb in nexus but again the aPole will be a structure in nexusform.vb
        'these antries do not change and will always be converted and loded with a metric source
        'but the dictionary sent complies in every respect from the form so just change into a structure
        Dim aStructure As modStructures.StructParameters
        Try
            ' IIf evaluates both arms. Non-numeric limits become 0 and a non-numeric diamGLLong
            ' becomes Nothing. geometry is always True. limitwind2, limitTrans and the transverse
            ' diameters are not set.
            aStructure = New modStructures.StructParameters() _
            With {.defLength = aPole.Item("defLength"), .defSunk1 = aPole.Item("defSunk1"),
                .defHeight = aPole.Item("defHeight"), .code = aPole.Item("code"),
                .weightTotal = aPole.Item("weightTotal"),
                .limitnowind = IIf(IsNumeric(aPole.Item("limitnowind")), aPole.Item("limitnowind"), 0),
                .limitwind1 = IIf(IsNumeric(aPole.Item("limitwind1")), aPole.Item("limitwind1"), 0),
                .limitultimate = IIf(IsNumeric(aPole.Item("limitultimate")), aPole.Item("limitultimate"), 0),
                .limitdownult = IIf(IsNumeric(aPole.Item("limitdownult")), aPole.Item("limitdownult"), 0),
                .geometry = True, .setName = aPole.Item("setName"), .diamAvLong = aPole.Item("diamAvLong"),
                .diamGLLong = IIf(IsNumeric(aPole.Item("diamGLLong")), aPole.Item("diamGLLong"), Nothing)
                }

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return aStructure
    End Function

    ''' <summary>
    ''' Appends the fixed custom pole file name to the folder from CustomPolesPath.
    ''' </summary>
    Private Function GetCustomPoleDBpath() As String
        Dim path As String = CustomPolesPath()
        path += "\pnwdata-custom-poles.xml"
        Return path
    End Function

    ''' <summary>
    ''' Reads the whole target file into a DataSet and appends one row built from the dictionary. A
    ''' permanent add saves through SaveTablestoXML, which backs up the file and splits off
    ''' poles-temp. A temp add writes only a copy of poles-temp, with no info table.
    ''' </summary>
    Private Function AddPoleToXMLfile(aPole As Dictionary(Of String, String), Permanent As Boolean) As Boolean
        Try
            'This code  allows me to run this routine from the APIcommon routine and avoid cyclic references
            Dim dsAdd As New DataSet
            Dim value As String
            Dim xmlr As Xml.XmlReader
            Dim dbpath, tblename As String
            If Permanent Then
                dbpath = CStr(TheModel.pnwdb)
                tblename = "structures1"

            Else
                dbpath = GetCustomPoleDBpath()
                tblename = "poles-temp"

            End If
            xmlr = Xml.XmlReader.Create(dbpath, New Xml.XmlReaderSettings)
            dsAdd.ReadXml(xmlr)
            xmlr.Close()
            With dsAdd.Tables(tblename)
                Dim drnew As DataRow = .NewRow
                For Each x As KeyValuePair(Of String, String) In aPole
                    value = x.Value
                    ' Values of "N/A" are skipped, so those columns stay DBNull. A key that is not
                    ' a column name throws ArgumentException, and the add returns False.
                    If value = "N/A" Then Continue For
                    drnew.Item(x.Key) = value
                Next
                .Rows.Add(drnew)
            End With
            If Permanent Then
                Return SaveTablestoXML(dsAdd)
            Else
                Return SaveTempPolesToXML(Nothing, dsAdd.Tables(tblename).Copy)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads the target file, removes the row with the given code from the named table, and saves
    ''' the result the same way AddPoleToXMLfile does.
    ''' </summary>
    Private Function DeleteRecordFromXMLfile(TableName As String, Code As String, Optional Permanent As Boolean = True) As Boolean
        Try
            Dim dsD As New DataSet
            Dim Dbpath As String
            If Permanent Then
                Dbpath = CStr(TheModel.pnwdb)
            Else
                Dbpath = GetCustomPoleDBpath()
            End If
            Dim xmlr = Xml.XmlReader.Create(Dbpath, New Xml.XmlReaderSettings)
            dsD.ReadXml(xmlr)
            xmlr.Close()
            Dim dt = dsD.Tables(TableName)
            ' Single quotes are doubled for the filter expression, so A'B becomes code='A''B'.
            Dim dr() = dt.Select("code='" & Replace(Code, "'", "''") & "'")
            ' Only the first match is removed. If there is no match, dr(0) throws, the user sees a
            ' message and the function returns False.
            dt.Rows.Remove(dr(0))
            If Permanent Then
                Return SaveTablestoXML(dsD)
            Else
                Return SaveTempPolesToXML(Nothing, dsD.Tables(TableName).Copy)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Before saving, the current database file is copied to a uniquely named file in the temp
    ''' folder. Tables are removed from ds0 as they are split off, so the caller's dataset changes.
    ''' In stress-strain mode the conductors table goes to USfilename unless that is "" or "dont save us".
    ''' For the main database, poles-temp goes to the custom pole file with a copy of the info
    ''' table. The rest goes to SQL or XML by licence type.
    ''' </summary>
    Public Function SaveTablestoXML(ds0 As DataSet, Optional USfilename As String = "", Optional DBfile As String = "") As Boolean
        Try
            If DBfile = "" Then DBfile = CStr(TheModel.pnwdb)
            ' The Guid makes the backup name unique, and the True argument lets it overwrite.
            Dim TempUSXMLfile As String = System.IO.Path.GetTempPath & "pnwdatabase_" & Guid.NewGuid.ToString & ".xml"
            System.IO.File.Copy(DBfile, TempUSXMLfile, True) 'put an updated backup in the temp folder for now

            ' Called before any tables are split off, so both the main file and the copy sent to
            ' the custom pole file carry the new save time.
            Dim dtInfo As DataTable = SetupInfoTable(ds0)
            If _StressStrain AndAlso USfilename <> "" AndAlso USfilename <> "dont save us" Then 'This is the US workingset xml file
                ' GetTempFileName also creates an empty file. The backup is written beside it with
                ' ".xml" appended to that name.
                TempUSXMLfile = System.IO.Path.GetTempFileName & ".xml"
                System.IO.File.Copy(USfilename, TempUSXMLfile)
                Dim dt0 As New DataTable

                dt0 = ds0.Tables("conductors").Copy

                ds0.Tables.Remove("conductors")
                dt0.WriteXml(USfilename, XmlWriteMode.WriteSchema)

            End If
            'My version for the PnW DB with custom poles in clk... file and metric only
            If ds0.Tables.Contains("poles-temp") AndAlso DBfile = TheModel.pnwdb Then
                Dim dt As New DataTable
                dt = ds0.Tables("poles-temp").Copy
                ' The table is removed from ds0 so it is written only to the custom pole file and
                ' not into the main file as well.
                ds0.Tables.Remove("poles-temp")
                SaveTempPolesToXML(dtInfo, dt)
            End If
            ' SaveTheDataTables reports its own errors, so True is returned even if this final
            ' write fails.
            SaveTheDataTables(ds0, DBfile)

            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Leaves the info table in ds0 with exactly one row holding the current time. It returns a
    ''' copy because a DataTable can belong to only one DataSet, and the copy goes into the custom
    ''' pole file's dataset.
    ''' </summary>
    Private Function SetupInfoTable(ds0 As DataSet) As DataTable
        Try
            Dim dt As DataTable
            Dim dr As DataRow
            If ds0.Tables.Contains("info") Then
                dt = ds0.Tables("info")
                dt.Rows.Clear()
            Else
                dt = New DataTable
                dt.TableName = "info"
                Dim dc As New DataColumn
                dc.ColumnName = "lastsaved"
                dt.Columns.Add(dc)
                ds0.Tables.Add(dt)
            End If
            dr = dt.NewRow
            dr.Item("lastsaved") = Now
            dt.Rows.Add(dr)
            Return dt.Copy
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the custom pole file with dtTemp and, if given, a copy of the info table, written
    ''' with its schema. dtTemp must not already belong to another DataSet, so the callers pass
    ''' copies or tables they have removed.
    ''' </summary>
    Private Function SaveTempPolesToXML(dtInfo As DataTable, dtTemp As DataTable) As Boolean
        Try
            Dim CustPoleDB = GetCustomPoleDBpath()
            Dim ds As DataSet
            ds = New DataSet
            ds.Tables.Add(dtTemp)
            If Not IsNothing(dtInfo) Then ds.Tables.Add(dtInfo.Copy)
            ds.WriteXml(CustPoleDB, XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Licence type 6 writes all tables through SQLconnect; any other type writes ds0 to the XML
    ''' file with its schema.
    ''' </summary>
    Private Sub SaveTheDataTables(ds0 As DataSet, _DBfile As String)
        Try

            If GetPnWOptEX("misc", "licencetype", 0) = 6 Then
                Dim conobj As New SQLconnect.SQLconnect

                conobj.WriteDatatablesToSQL(ds0)
            Else
                ds0.WriteXml(_DBfile, XmlWriteMode.WriteSchema)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Rewinds the stream to 0 so its whole content is written whatever its current position. The
    ''' content is decoded and written again as text, so it is not copied byte for byte.
    ''' </summary>
    Public Shared Sub SaveAstreamToAfile(sFile As String, mems As System.IO.MemoryStream)
        Dim file As New System.IO.StreamWriter(sFile)

        mems.Position = 0

        Dim r As System.IO.StreamReader = New System.IO.StreamReader(mems)

        Dim line As String

        line = r.ReadToEnd()

        file.Write(line)

        file.Close()
    End Sub
#Region "Options"

    ''' <summary>
    ''' On the SQL path nothing is returned, so the result is False. On the JSON path the result is
    ''' SetPnWOptToJson's result.
    ''' </summary>
    Public Function SetPnWOptEX(sect As String, key As String, value As String) As Boolean
        If GetPnWOptEX("misc", "licencetype", 0) = 6 Then
            Dim conobj As New SQLconnect.SQLconnect
            conobj.WriteOptionToSQL(sect, key, value)
            conobj.CloseConnection()

        Else
            Return SetPnWOptToJson(sect, key, value)
        End If
    End Function

    ''' <summary>
    ''' Reads the options JSON file, sets the key in the section, creating the section if needed,
    ''' then re-indents and overwrites the file. The in-memory option cache is not updated here, so
    ''' GetPnWOptEX keeps returning the old value until LoadOpts runs again.
    ''' </summary>
    Private Function SetPnWOptToJson(sect As String, key As String, value As String) As Boolean
        Try
            Dim path = CStr(CType(Options, Dictionary(Of String, Object)).Item("polesnwiresinipath"))


            Dim r As New IO.StreamReader(path)

            Dim json = r.ReadToEnd()
            r.Close()
            Dim jsonObject As Object = New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(json)

            ' DeserializeObject returns a Dictionary(Of String, Object) here, so the late-bound
            ' containskey call and the indexers work on it.
            If Not jsonObject.containskey(sect) Then jsonObject(sect) = New Dictionary(Of String, String)
            jsonObject(sect)(key) = value


            Dim newjson = New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(jsonObject)
            Dim newjsonStr = newjson.ToString()

            ' JavaScriptSerializer writes compact text, so it is indented before being written to
            ' the file.
            Dim prettifiedjson As String = JsonPrettify(newjsonStr)
            Dim w As New System.IO.StreamWriter(path, False)
            w.Write(prettifiedjson)
            w.Close()
            Return True
        Catch ex As System.Collections.Generic.KeyNotFoundException
        Catch ex As Exception
            ' A KeyNotFoundException, such as a missing path entry in Options, returns False with
            ' no message. Other errors show a message and return False.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Copies the whole token tree through Json.NET with indenting. Invalid JSON throws to the
    ''' caller.
    ''' </summary>
    Private Function JsonPrettify(json As String) As String
        Using stringReader = New System.IO.StringReader(json)
            Using stringWriter = New System.IO.StringWriter()
                Dim jsonReader = New JsonTextReader(stringReader)
                Dim jsonWriter = New JsonTextWriter(stringWriter) With {.Formatting = Newtonsoft.Json.Formatting.Indented}
                jsonWriter.WriteToken(jsonReader)
                Return stringWriter.ToString()
            End Using
        End Using
    End Function


    ''' <summary>
    ''' The default is the string "0", so this overload always returns text.
    ''' </summary>
    Public Function GetPnWOptEX(sect As String, key As String) As Object
        Return GetPnWOptEX(sect, key, "0")

    End Function
    ''' <summary>
    ''' The type of Def decides the return type. The cached value is converted to that type, and
    ''' blank text falls back to Def.
    ''' </summary>
    Public Function GetPnWOptEX(sect As String, key As String, Def As Object) As Object
        ''cells of the dictionary are as string so a numeric value that has been retrieved should go into a numeric field
        ''so the def is cast to determine the return type

        Try
            Dim k As Object
            ' Keys are flattened as section_key, for example "misc_licencetype".
            If cOptions.Contains(sect & "_" & key) Then
                k = cOptions.Item(sect & "_" & key)
            Else

                k = Def
            End If

            If TypeOf Def Is String Then

                Return k.ToString

            ElseIf TypeOf Def Is Single Then
                If k.ToString.Trim.Length = 0 Then k = Def
                Return Convert.ToSingle(k)
            ElseIf TypeOf Def Is Double Then
                If k.ToString.Trim.Length = 0 Then k = Def
                Return Convert.ToDouble(k)
            ElseIf TypeOf Def Is Int16 Or TypeOf Def Is Int32 Or TypeOf Def Is Int64 Then
                If k.ToString.Trim.Length = 0 Then k = Def
                ' Integer defaults still return a Single, so a stored "6" gives 6.0F. Callers
                ' comparing the result with 6 still match.
                Return Convert.ToSingle(k)
            ElseIf TypeOf Def Is Boolean Then
                ' For a Boolean default, blank, "0" or "false" in any case give False; anything
                ' else, including "no", gives True.
                If k.ToString.Trim.Length = 0 Then Return False
                If k.ToString = "0" Or k.ToString.ToLower = "false" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return k.ToString
            End If
        Catch ex As Exception
            ' A failed conversion, such as "abc" with a Single default, returns Def unchanged.
            Return Def
        End Try
    End Function

    ''' <summary>
    ''' Fills the option cache from the JSON options file, then replaces it entirely with SQL
    ''' options when the licence type is 6, and finally copies selected options into variables. It
    ''' must run before GetPnWOptEX can return stored values.
    ''' </summary>
    Public Sub LoadOpts()
        Try

            'with SQL the SQLconnect class will read in the table and convert it to a dictionary
            'without SQL we will use this standard routine for the file system and a commanStandard strains
            cOptions.Clear()

            Dim sOptionsObj As System.Collections.Generic.Dictionary(Of String, System.Object)
            Dim json As String
            Dim r As New System.IO.StreamReader(CStr(CType(Options, Dictionary(Of String, Object)).Item("polesnwiresinipath")))
            json = r.ReadToEnd()
            r.Close()


            Dim jsonObject As Dictionary(Of String, System.Object)

            jsonObject = New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(json)

            ''populate the collection cOptions from the json file
            For i As Short = 0 To jsonObject.Keys.Count - 1
                ' Each top-level JSON section must be an object, and its values are stored as text
                ' under section_key. A top-level value that is not an object fails the cast, which
                ' stops loading with a message.
                Dim skey = jsonObject.Keys(i)
                sOptionsObj = jsonObject.Item(skey)

                For j As Short = 0 To sOptionsObj.Keys.Count - 1
                    Dim k = sOptionsObj.Keys(j)
                    Dim v = CStr(sOptionsObj.Item(k))
                    ' Collection keys ignore case and must be unique. Section "a_b" with key "c"
                    ' and section "a" with key "b_c" both become "a_b_c", so the second Add
                    ' throws.
                    cOptions.Add(v, skey & "_" & k)
                Next
            Next


            ' The licence type is read from the JSON just loaded, and it decides whether SQL
            ' options replace the whole cache.
            Dim InsColumn As Short = GetPnWOptEX("misc", "licencetype", 0)
            If InsColumn = 6 Then 'SQL

                Dim conobj As New SQLconnect.SQLconnect
                Dim d = conobj.ReadOptions

                cOptions.Clear()
                For Each k As KeyValuePair(Of String, String) In d
                    cOptions.Add(k.Value, k.Key)
                Next

            End If
            ' Runs after the cache is final so the variables read from the right source.
            LoadSpecificOptionsToVariables()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Load options")
        End Try
    End Sub
    Private Sub LoadSpecificOptionsToVariables()
        ' The StandardTemperature setter parses with CSng, so a non-numeric stdtemp throws into
        ' LoadOpts' Catch. A missing key gives "0".
        StandardTemperature = CStr(GetPnWOptEX("sagten", "stdtemp"))
    End Sub

#End Region

#Region "Blowout and Sag & Tension"

    ''' <summary>
    ''' Returns the vertical force at each end of a catenary span, passed through Conv_kN2lbs.
    ''' ActTens is in kN and Condmass in kg/m. The lowest point of the curve is located from the
    ''' level difference, and each end force is H·sinh(x/c) at that end's offset from the lowest
    ''' point.
    ''' </summary>
    Public Function CalcUplift(Span As Single, Vertical As Single, Sag As Single, ActTens As Single, Condmass As Single) As (Single, Single)
        Dim Tan1, Tan2 As Single
        Dim strength As Single = ActTens * 1000
        Dim Distance As Single = Span
        Dim c As Single
        ' c = H/w is the catenary constant in metres. For example, 10 kN and 1 kg/m give c ≈
        ' 1019.7.
        c = strength / (Condmass * G_Metric)
        Dim h As Single
        h = Vertical / (2 * c * Math.Sinh(Distance / 2 / c))
        ' c·h is the horizontal shift of the lowest point from mid-span. With no level difference
        ' h is 0, so the lowest point is at mid-span.
        h = InvSinh(h)

        Dim X1, H1 As Single
        X1 = c * h - Distance / 2
        H1 = strength * Math.Sinh(X1 / c)
        Tan1 = H1

        Dim X2, H2 As Single
        X2 = c * h + Distance / 2
        ' The second end is negated so both ends are reported with the same sign convention.
        H2 = -strength * Math.Sinh(X2 / c)
        Tan2 = H2
        ' Example: 10 kN, 1 kg/m, a level 100 m span. X1 is −50 and X2 is 50, and both ends give
        ' −490.5 N, together the 981 N weight of 100 m of conductor, before conversion.
        Return (Conv_kN2lbs(CSng(Tan1 / 1000)), Conv_kN2lbs(CSng(Tan2 / 1000)))

    End Function
    ''' <summary>
    ''' Inverse hyperbolic sine, ln(x + √(x² + 1)). It computes the same thing as Arsh.
    ''' </summary>
    Public Function InvSinh(x As Single) As Single
        Return CSng(Math.Log(x + Math.Sqrt(x ^ 2 + 1)))
    End Function

    Private mDragFactorCond As Single
    ''' <summary>
    ''' A stored value of 0 or less, including the unset value, reads as 1. GetAngleOfSwing and
    ''' mCondLoad set it from the conductor's Drag.
    ''' </summary>
    Public Property DragFactorCond As Single
        Set
            mDragFactorCond = Value
        End Set
        Get
            If mDragFactorCond > 0 Then Return mDragFactorCond Else Return 1
        End Get
    End Property
    Public Property Loading As String
        Set
            mLoading = Value
        End Set
        Get
            Return mLoading
        End Get
    End Property

    ''' <summary>
    ''' Stored as Single and exposed as text. A value from the sag-tension form overrides the stored
    ''' one when it has a value. The setter's CSng throws on non-numeric text.
    ''' </summary>
    Public Shared Property StandardTemperature As String
        Set(value As String)
            _StandardTemperature = CSng(value)
        End Set
        Get
            If TempFromSagTenForm.HasValue Then
                Return CStr(TempFromSagTenForm.Value)
            Else
                Return CStr(_StandardTemperature)
            End If
        End Get
    End Property
    Private Shared _StandardTemperature As Single

#Region "ExcludedTerms"

    Public bNoWindLoad As Boolean
    ''' <summary>
    ''' Gets the swing angle and slope factor, the tension under wind, and the sag under the
    ''' combined load times the slope factor. Returns sag·sin(swing) rounded to 3 places, or 0 on an
    ''' exception.
    ''' </summary>
    Public Function mBlowoutEX(Vertical As Single, Span As Single, Temperature As Single, StdTension As Single,
                               MES As Single, Conductor As String, _ConductorParameters As CondParameters,
                               ModifiedBlowWindPress As Single) As Single
        Try
            Dim AngleOfSwing As Single
            Dim BlowSag As Single
            Dim BlowTension As Single
            Dim Blowout As Single

            ' GetAngleOfSwing sets Loading to "None". The value is saved here and restored before
            ' returning so callers see their own loading afterwards.
            Dim HoldLoad As String = Loading

            Dim tMember = GetAngleOfSwing(Vertical, Span, _ConductorParameters, ModifiedBlowWindPress)

            AngleOfSwing = tMember.Item1
            BlowSag = tMember.Item2

            BlowTension = mActTensCalc(
                StdTension, MES, Temperature, Conductor, ModifiedBlowWindPress, 0, _ConductorParameters)
            ' mCondLoad gives the resultant weight-plus-wind load per metre, which mSagCalc turns
            ' into a catenary constant.
            BlowSag = BlowSag * mSagCalc(BlowTension, mCondLoad(ModifiedBlowWindPress, _ConductorParameters), Span,
                                         Vertical)
            Blowout = BlowSag * Math.Sin(AngleOfSwing)

            Loading = HoldLoad
            Return CSng(Math.Round(Blowout, 3))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    'not used ?
    Public Function mBlowoutEX_future(Vertical As Single, Span As Single, Temperature As Single, StdTens As Single,
                                      MES As Single, Conductor As String, _ConductorParameters As CondParameters,
                                      ModifiedBlowWindPress As Single, Optional bUseNoWindSag As Boolean = False) As Single
        Try
            Dim HoldLoad = Loading
            Dim Blowout As Single
            Dim modBlowWindPressure2 As Single
            If bUseNoWindSag Then
                modBlowWindPressure2 = 0
            Else
                modBlowWindPressure2 = ModifiedBlowWindPress
            End If
            Blowout = GetBlowout(Vertical, Span, Temperature, StdTens, MES, Conductor, _ConductorParameters,
                                 modBlowWindPressure2, ModifiedBlowWindPress)
            Loading = HoldLoad
            Return CSng(Math.Round(Blowout, 3))
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Private Function GetBlowout(Vertical As Single, Span As Single, Temperature As Single, StdTens As Single,
                                MES As Single, Conductor As String, _ConductorParameters As CondParameters,
                                WindPress As Single, ModifiedBlowWindPressure As Single) As Single
        Try
            Dim AngleOfSwing As Single
            Dim BlowSag As Single
            Dim BlowTension As Single
            Dim Blowout As Single

            Dim tMember = GetAngleOfSwing(Vertical, Span, _ConductorParameters, ModifiedBlowWindPressure)

            AngleOfSwing = tMember.Item1
            BlowSag = tMember.Item2
            BlowTension = mActTensCalc(StdTens, MES, Temperature, Conductor, WindPress, 0, _ConductorParameters)
            BlowSag = BlowSag * mSagCalc(BlowTension, mCondLoad(WindPress, _ConductorParameters), Span, Vertical)
            Blowout = CSng(BlowSag * Math.Sin(AngleOfSwing))
            Return Blowout
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function
    ''' <summary>
    ''' Returns the swing angle in radians, atan(wind force per metre / weight per metre), and the
    ''' slope factor for the span. Example: 500 Pa on a 20 mm conductor of 1 kg/m gives
    ''' atan(10/9.807) ≈ 0.795 rad.
    ''' </summary>
    Private Function GetAngleOfSwing(Vertical As Single, Span As Single, _ConductorParameters As CondParameters,
                                     ModifiedBlowWindPress As Single) As (Single, Single)
        Try
            Loading = "None"
            DragFactorCond = _ConductorParameters.Drag
            Dim blowsag As Single
            ' The slope factor is the chord length over the horizontal span. Span 100 and rise 10
            ' give 1.005.
            blowsag = Math.Sqrt(Span ^ 2 + Vertical ^ 2) / Span
            ' Diam is in mm, so dividing by 1000 gives wind force per metre as pressure times
            ' diameter.
            Dim Bloadc As Single = ModifiedBlowWindPress * _ConductorParameters.Diam / 1000 'condload plus the correct drag condition
            Dim AngleSwing As Single = CSng(Math.Atan(Bloadc / (_ConductorParameters.Mass * G_Metric)))

            Return (AngleSwing, blowsag)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function
#End Region


#Region "Non-Excluded Terms"

    ''' <summary>
    ''' Unpacks the conductor and calls the main overload. A Nothing Condp throws, so the result is
    ''' −1.
    ''' </summary>
    Public Function mActTensCalc(StdTens As Single, MES As Single, Temperature As Single, Conductor As String,
                                 ModifiedWindPressure As Single, Optional k As Single = 0,
                                 Optional Condp As Structures.modStructures.CondParameters = Nothing) As Single
        Try
            Return mActTensCalc(StdTens, MES, Temperature, Condp.CSA, Condp.ExpCoeff, Condp.ModElast, Condp.Mass,
                                Condp.Diam, Condp.InitMass, ModifiedWindPressure, k)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Solves the change-of-state cubic T³ + EndZero·T² + W = 0 for the tension under the new
    ''' temperature and load, using Cardano's method, and returns it in kN rounded to 3 places.
    ''' Returns −1 on an exception and 0 when mSecurityOKc is False.
    ''' </summary>
    Public Function mActTensCalc(StdTens As Single, MES As Single, Temperature As Single, CSA As Single, ExpCoeff As Single, ModElast As Single,
                          mass As Single, diam As Single, initmass As Single, ModifiedWindPressure As Single, Optional k0 As Single = 0) As Single
        '=============================================================
        'This function calculates the actual tension in a conductor
        Dim TempChange, StdTension, C1, K1 As Single
        Dim p, q, D0, D1, phi, x1, x2, x3, M, cpt, G, N, W As Single
        Dim n1, v0, v1, DiamUp, x, EndZero As Single
        '=============================================================
        If mSecurityOKc Then
            Try
                ' In stress-strain mode the standard tension is returned unchanged.
                If _StressStrain Then Return StdTens
                ' Change from the standard temperature, which passes through Conv_F2C first.
                TempChange = Temperature - Conv_F2C(CSng(StandardTemperature))

                ' The final unit load is the resultant of weight and wind per metre plus k0.
                DiamUp = Math.Sqrt((mass * G_Metric) ^ 2 + (ModifiedWindPressure * diam / 1000) ^ 2) + k0

                ' The reference state uses InitMass, so it stays fixed when Mass changes.
                C1 = initmass * G_Metric
                StdTension = StdTens * 1000
                K1 = ModElast * 1000
                N = 1
                ' Check: with no temperature change and DiamUp equal to C1, T = StdTension makes
                ' T³ + EndZero·T² + W equal to zero, so the standard tension comes back unchanged.
                EndZero = K1 * CSA * (C1 ^ 2 * MES ^ 2 / (24 * (StdTension ^ 2)) + ExpCoeff * TempChange) - StdTension
                M = 0
                W = -1 * (K1 * CSA * (DiamUp ^ 2) * MES ^ 2) / 24

                ' With M = 0 and N = 1, these are the usual Cardano terms for the reduced cubic,
                ' and phi is its discriminant.
                q = ((3 * M) / N - (EndZero ^ 2) / (N ^ 2)) / 3
                p = ((2 * EndZero ^ 3) / N ^ 3 - 9 * EndZero * M / N ^ 2 + 27 * W / N) / 27
                phi = (p ^ 2) / 4 + (q ^ 3) / 27


                ' A positive phi means one real root, built from the two real cube roots. Cube
                ' keeps the sign of negative arguments.
                If phi > 0 Then
                    v0 = -1 * (p / 2) + (phi ^ 0.5)
                    D0 = Cube(v0)
                    v1 = -1 * (p / 2) - (phi ^ 0.5)
                    D1 = Cube(v1)
                    x = D0 + D1 - EndZero / 3 / N
                Else
                    ' Otherwise there are three real roots. n1 = √(−q³/27), and the trigonometric
                    ' form below takes the k = 0 root, which is the largest.
                    n1 = (p ^ 2 / 4 - phi) ^ 0.5
                    x1 = Cube(n1)
                    x2 = Math.Acos(-1 * p / 2 / n1)
                    x3 = -1 * x1
                    cpt = Math.Cos(x2 / 3)
                    G = Math.Sqrt(3) * Math.Sin(x2 / 3)
                    x = -1 * EndZero / 3 / N
                    x = 2 * x1 * Math.Cos(x2 / 3) - EndZero / 3 / N

                End If
                ' Converts from N to kN and rounds to 3 decimal places.
                Return CSng(Math.Round(x / 1000, 3))
            Catch ex As Exception
                Return -1
            End Try
        End If

    End Function

    Public Function mSagCalc(ActTens As Single, CondLoad As Single, Span As Single, VertDiff As Single) As Single
        '----------------------------------------------------------------
        'This function calculates the sag of a conductor from external values
        '----------------------------------------------------------------
        If mSecurityOKc Then
            Try
                ' The catenary constant in metres is tension in N over load per metre. For
                ' example, 10 kN and 10 N/m give 1000.
                Dim CatConst As Single = ActTens * 1000 / CondLoad
                Return mSagCalc(CatConst, Span, VertDiff)
            Catch ex As Exception
                Return -1
            End Try
        End If
    End Function
    Public Function mSagCalc(CatConst As Single, Span As Single, VertDiff As Single) As Single
        '----------------------------------------------------------------
        'This function calculates the sag of a conductor from an external value
        '----------------------------------------------------------------
        If mSecurityOKc Then
            Try
                Dim SagMetric As Single
                ' q2 is half the span divided by the catenary constant.
                Dim q2 As Single = Span / (2 * CatConst)
                Dim phi As Single 'don't need zos since we calc that here too
                Dim theta As Single
                phi = VertDiff / (2 * CatConst * Math.Sinh(q2))
                theta = VertDiff / Span
                SagMetric = q2 - Arsh(phi) + Arsh(theta)
                ' VB evaluates / and * left to right, so this is (SagMetric / 2) · theta.
                SagMetric = SagMetric / 2 * theta
                ' 1 / 2 is 0.5 because / always divides in floating point in VB.
                SagMetric = SagMetric - (Math.Sinh(1 / 2 * Arsh(theta))) ^ 2
                SagMetric = SagMetric + (Math.Sinh(1 / 2 * (q2 - Arsh(phi)))) ^ 2
                ' For a level span, phi and theta are 0 and the result is 2c·sinh²(L/4c). With c =
                ' 1000 and span 100 that gives 1.250 m.
                SagMetric = 2 * CatConst * SagMetric
                Return CSng(Math.Round(SagMetric, 3))
            Catch ex As Exception
                Return -1
            End Try
        End If
    End Function

    Public Function mCondLoad(ModifiedWindPressure As Single, Conds As CondParameters, Optional k As Single = 0) As _
        Single
        ' Also sets DragFactorCond from the conductor as a side effect.
        DragFactorCond = Conds.Drag
        ' Resultant of weight and wind per metre plus k. For example, 1 kg/m with 500 Pa on 20 mm
        ' gives √(96.17 + 100) = 14.01.
        Dim UnitLoad As Single = CSng(Math.Sqrt((Conds.Mass * G_Metric) ^ 2 + (ModifiedWindPressure * Conds.Diam / 1000) ^
                                                2) _
                                                 + k)
        Return CSng(Math.Round(UnitLoad, 2))
    End Function
#End Region

#Region "Utility"
    Private Function Arsh(x As Single) As Single
        Return CSng(Math.Log(x + Math.Sqrt(x ^ 2 + 1)))
    End Function

    ''' <summary>
    ''' Real cube root. Negative inputs are handled through their absolute value because ^ with a
    ''' fractional exponent gives NaN for a negative base. For example, −8 gives −2.
    ''' </summary>
    Private Function Cube(what As Single) As Single
        If what < 0 Then
            Dim z As Single = -what
            Dim y As Single = CSng(z ^ (1 / 3))
            Cube = -y
        Else
            Cube = CSng(what ^ (1 / 3))
        End If
    End Function
#End Region

#Region "Minimum Equivalent span"

    ''' <summary>
    ''' Equivalent span is √(ΣL³/ΣL). Spans of 100 and 200 give √(9,000,000/300) = 173.21. An empty
    ''' array gives 0/0, which is NaN.
    ''' </summary>
    Public Function mCalcMES(SpanLens() As Single) As Single
        Dim SumofRiseTimesSpan As Single = 0
        Dim SumOfSpans As Single = 0
        Dim mes As Single
        Dim res As Single

        If mSecurityOKc Then

            For Each res In SpanLens


                SumOfSpans += res
                SumofRiseTimesSpan += res ^ 3
            Next
            mes = CSng(Math.Round(Math.Sqrt(SumofRiseTimesSpan / SumOfSpans), 2))
            Return mes
        End If
    End Function

    Public Function mCalcMES(SpanLens() As Single, Hts() As Single) As Single
        'used in pole snw also
        Dim Sum_L_x_H As Single = 0
        Dim Sum_H As Single = 0

        Dim Hyp As Single
        Dim L As Single

        If mSecurityOKc Then

            For i As Short = 0 To SpanLens.Length - 1
                ' The hypotenuse of each span and its height difference. Hts needs at least as
                ' many items as SpanLens; otherwise the index throws to the caller, as there is no
                ' Try.
                Hyp = CSng((SpanLens(i) ^ 2 + Hts(i) ^ 2) ^ 0.5)
                Sum_H += Hyp
                Sum_L_x_H += L ^ 4 / Hyp
            Next i

            Return CSng(Math.Round(Math.Sqrt(Sum_L_x_H / Sum_H), 3))
        End If
    End Function

    ''' <summary>
    ''' The centroid height of a tapered section is ht/3·(2·tip + ground)/(tip + ground). The /1000
    ''' or /12 scaling cancels in that ratio, so both branches give the same value. For example, ht
    ''' 10, tip 200 and ground 300 give 4.67.
    ''' </summary>
    Private Function mCentr(ht As Single, stip As Single, sgnd As Single) As Single
        ' This function calculates how far above ground is the pole centroid position
        ' in SI units, both metric or imperial
        Try
            Dim res As Single
            If MetricLocal Then
                res = ht / 3 * ((2 * stip / 1000 + sgnd / 1000) / (stip / 1000 + sgnd / 1000))
            Else
                res = CSng(ht / 3 * ((2 * stip / 12 + sgnd / 12) / (stip / 12 + sgnd / 12)))
            End If

            Return CSng(Math.Round(res, 2))

        Catch ex As Exception
            ' On an exception the centroid is taken as half the height.
            Return CSng(0.50 * ht)
        End Try
    End Function
#End Region
#End Region

#Region "Get centroid"

    ''' <summary>
    ''' Returns the centroid height above ground. It defaults to half of HtAG, and uses the
    ''' tapered-section centroid over TipHt when catalogue diameters allow. As a side effect, it may
    ''' also update ThePole.AveDiam, which is passed ByRef.
    ''' </summary>
    Public Function GetCentroid(ByRef ThePole As modStructures.PoleData, UseMidHt As Short) As Single
        'midht = 1
        'used in pole snw also
        'This function calculates how far above ground pole centroid is,
        'according to the GLdiam variable
        'If there are no such data for a pole type and GLdiam, it is assumed to be 1/2
        Const midflevel As Single = 0.5
        Dim srccentr, diam As Single
        srccentr = CSng(midflevel * ThePole.HtAG)
        Try
            Select Case UseMidHt
                Case 1 'mid-height of pole selected, so don't do gl calc stuff
                    Return srccentr
                Case Else
                    ' just do what it did before
            End Select

            ' A blank type returns the default. A type missing from StructuresDB makes Item throw,
            ' and the Catch also returns the default.
            If IsNothing(ThePole.Type) OrElse ThePole.Type.Length = 0 Then Return srccentr

            Dim PoleItem As modStructures.StructParameters = StructuresDB.Item(ThePole.Type)
            If PoleItem.diamTipLong > 0 Then
                If PoleItem.diamGLLong > 0 Then
                    srccentr = mCentr(ThePole.TipHt, PoleItem.diamTipLong, PoleItem.diamGLLong)
                    diam = PoleItem.diamGLLong
                ElseIf PoleItem.diamButtLong > 0 Then
                    ' Interpolates the diameter at the sinking depth, linearly from butt to tip
                    ' over defLength. For example, butt 300, tip 200, defLength 12 and sinking 2
                    ' give 300 − 2/12·100 = 283.33.
                    diam = CSng(PoleItem.diamButtLong - ThePole.Sinking / (PoleItem.defLength) * (PoleItem.diamButtLong - PoleItem.diamTipLong))
                    srccentr = mCentr(ThePole.TipHt, PoleItem.diamTipLong, diam)
                Else
                    Return srccentr
                End If
                ' Overwrites the caller's AveDiam with the mean of the ground-line and tip
                ' diameters, rounded to 3 places.
                ThePole.AveDiam = CSng(Math.Round((diam + PoleItem.diamTipLong) / 2, 3))

                Return srccentr
            Else
                Return srccentr
            End If

        Catch ex As Exception
            Return srccentr

        End Try
    End Function
#End Region

End Class
