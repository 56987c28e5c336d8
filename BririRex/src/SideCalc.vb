' Builds the sideways wind load on a conductor set for each wind direction around the circle and
' adds it into the shared loadVec1 table. The constructor takes the span and conductor values as
' Objects and converts them to Single or Short, so a value that cannot convert throws.
' CalcSideWind reads the module settings mStep and mReductionSide and uses ModWindPress for the
' pressure. CalcCctNormalAngle picks which side of the conductor the force pushes toward.
Option Compare Text

Public Class SideCalc

    Private aLength As Single
    Private aDiam As Single
    Private CctAngle As Single
    Private attachHt As Single
    Private BaseWindPress As Single
    Private NumCond As Short
    Private aWindCat As Single
    Private HtFlex As Single
    Public Sub New(ByVal Len0 As Object, ByVal Diam0 As Object, ByVal cctan0 As Object, ByVal attht0 As Object, ByVal windpr0 As Object, ByVal numc0 As Object, ByVal windcat0 As Object, ByVal htfl As Object)
        aLength = Len0
        aDiam = Diam0
        CctAngle = cctan0
        attachHt = attht0
        BaseWindPress = windpr0
        NumCond = numc0
        aWindCat = windcat0
        HtFlex = htfl
    End Sub
    Public Sub CalcSideWind()
        Dim cnt As Integer
        Dim delta As Single
        Dim Fact As Single
        Dim WindForce As Single
        Dim WndAngle As Single
        Dim wf As Single
        ' The loop advances by mStep, so it relies on mStep being positive, and loadVec1 must hold
        ' an entry for each angle reached.
        For cnt = 0 To 359 Step mStep
            ' Folds the angle between wind and circuit into 0..180, e.g. CctAngle 350 and cnt 10
            ' give 340, then 20.
            delta = Math.Abs(cnt - CctAngle)
            If delta > 180 Then
                delta = 360 - delta
            End If
            ' 1 applies no reduction, 2 uses sin squared, 3 uses sin; any other value keeps Fact
            ' from the previous step, starting at zero.
            Select Case mReductionSide
                Case 1
                    Fact = 1
                Case 2
                    Fact = Math.Pow(Sind(delta), 2)
                Case 3
                    Fact = Sind(delta)
            End Select
            WindForce = BaseWindPress * Fact
            wf = ModWindPress(WindForce, aLength, False) * aDiam / 1000
            ' Scales by the ratio of attachment height to HtFlex and by the conductor count.
            wf = wf * 0.5 * aWindCat / 1000 * attachHt / HtFlex * NumCond
            WndAngle = CalcCctNormalAngle(CctAngle, cnt)
            ' Adds rather than assigns, so repeated calls for several conductor sets accumulate.
            loadVec1(cnt).xWindSpan_MWL = loadVec1(cnt).xWindSpan_MWL + wf * Cosd(WndAngle)
            loadVec1(cnt).yWindSpan_MWL = loadVec1(cnt).yWindSpan_MWL + wf * Sind(WndAngle)
        Next
    End Sub
    ''' <summary>
    ''' Returns the normal on the wind's side, in 0..360, e.g. CctAngle 30 with wind 100 gives -60,
    ''' then 300; wind 250 gives 120.
    ''' </summary>
    Private Function CalcCctNormalAngle(ByVal CctAngle As Object, ByVal WindAngle As Object) As Single
        Dim CctDefault As Single

        'set the default wind direction
        'Set it to a Normal to the conductor angle.
        CctDefault = CctAngle + 180
        If CctDefault >= 360 Then
            CctDefault = CctDefault - 360
        End If
        If CctAngle < 180 Then
            If WindAngle >= CctAngle And _
               WindAngle < CctDefault Then
                CalcCctNormalAngle = CctAngle - 90
            Else
                CalcCctNormalAngle = CctAngle + 90
            End If
        Else
            If WindAngle >= CctDefault And _
               WindAngle < CctAngle Then
                CalcCctNormalAngle = CctAngle + 90
            Else
                CalcCctNormalAngle = CctAngle - 90
            End If
        End If
        If CalcCctNormalAngle >= 360 Then
            CalcCctNormalAngle = CalcCctNormalAngle - 360
        End If
        If CalcCctNormalAngle < 0 Then
            CalcCctNormalAngle = CalcCctNormalAngle + 360
        End If
    End Function

End Class
