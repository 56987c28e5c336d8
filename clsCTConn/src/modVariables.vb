' Keeps the shared state for this library in one module. Most properties hold no storage of their
' own: each getter and setter forwards to a field in StressStrain.modVars or
' StressStrain.modClsCT, so code here and code using those modules read and write the same values.
' The other members are plain module fields for grids, flags, the model object and a scratch
' dictionary, each at its type default until something assigns it.
#Region "Imports"

Imports System.Windows.Forms

Imports PnWModel

Imports SagCalcOneInstalation.modClsconductor

#End Region

Public Module modVariables


#Region "Members"

    Friend clsLoadCalc As StressStrain.clsLoadAndCalc

    Friend Const StdDensity As Single = 56.6563!

    ''' <summary>
    ''' Forwards to StressStrain.modVars.conductor_selected; setting it stores the same array
    ''' reference there, so later changes to its rows are seen through both names.
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property Conductor_selected() As DataRow()


        Get
            Return StressStrain.modVars.conductor_selected
        End Get
        Set

            StressStrain.modVars.conductor_selected = Value

        End Set

    End Property

    ''' <summary>
    ''' Same pass-through as Conductor_selected, but for StressStrain.modVars.conductor_fake.
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property Conductor_fake() As DataRow()


        Get
            Return StressStrain.modVars.conductor_fake
        End Get
        Set

           StressStrain.modVars.conductor_fake = Value

        End Set

    End Property
    ''' <summary>
    ''' Both grid references start as Nothing and stay so until a caller assigns them.
    ''' </summary>
    Friend dgvResultsGrid As DataGridView
    Friend dgvStrTableGrid As DataGridView

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property conductorPopertyDataTable As DataTable

        Get
            Return StressStrain.modClsCT.conductorPopertyDataTable
        End Get
        Set

           StressStrain.modClsCT.conductorPopertyDataTable = Value

        End Set

    End Property

    Public mXMLcontents As String

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property helper() As SagCalcOneInstalation.SagCalcHelper

        Get
            Return StressStrain.modClsCT.helper
        End Get
        Set

            StressStrain.modClsCT.helper = Value

        End Set

    End Property

    ''' <summary>
    ''' Wraps the underscore-named field in StressStrain.modClsCT rather than a same-named one.
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property Reportingcase() As String

        Get
            Return StressStrain.modClsCT._Reportingcase
        End Get
        Set

            StressStrain.modClsCT._Reportingcase = Value

        End Set

    End Property

    ''' <summary>
    ''' A Visual Basic Collection, whose items are indexed from 1, not 0.
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property collCases() As Collection

        Get
            Return StressStrain.modClsCT.collCases
        End Get
        Set

            StressStrain.modClsCT.collCases = Value

        End Set

    End Property

    Friend mMES As Single
    Friend mInclinedFt As Single
    Friend mDefCond As String

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property dtLoadings() As DataTable

        Get
            Return StressStrain.modClsCT.dtLoadings
        End Get
        Set

            StressStrain.modClsCT.dtLoadings = Value

        End Set

    End Property

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Property dtLoadTemps() As DataTable

        Get
            Return StressStrain.modClsCT.dtLoadTemps
        End Get
        Set

            StressStrain.modClsCT.dtLoadTemps = Value

        End Set

    End Property

    ''' <summary>
    ''' colname and colDisplayName are matched by index, so both must keep the same length (nine)
    ''' and order. For example, index 5 maps "sagft final" to "Final sag" and index 8 maps "H" to
    ''' "Initial Tension".
    ''' </summary>
    Friend colname() As String = New String() {"TC", "Wind", "ice", "k", "effectiveWeight", "sagft final", "H final", "SagFt", "H"}
    Friend colDisplayName() As String = New String() {"Temp", "Wind", "Ice", "k", "Effective Weight", "Final sag", "Final Tension", "Initial sag", "Initial Tension"}

    ''' <summary>
    ''' These flags start False until set.
    ''' </summary>
    Friend mUseForSegment As Boolean
    Friend mUseforTipload As Boolean
    Friend TrialMode As Boolean

    Friend apim As clspnwmodel

    ''' <summary>
    ''' Created when the module initializes, so keys can be added without a null check; the default
    ''' comparer makes keys case-sensitive.
    ''' </summary>
    Public TempTens As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

#End Region

End Module
