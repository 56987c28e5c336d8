' Works out the diameter and mass of an ice-covered conductor for the current loading case.
' CalcIceLoading either loads ice.dll from the application folder and calls its Diameter and Mass
' methods by reflection, or uses this module's own Diameter and Mass. On every call, the local
' routines reload up to four ice cases from the "sagten" options into the shared Loadings list.
' They then use the case whose label matches the loading setting. Option Compare Text makes that
' label match case-insensitive.
Option Compare Text

Imports System.Reflection

Module IceThings

    ''' <summary>
    ''' Reused buffer for LoadLoadings; because LoadingSet is a Structure, each Add stores a copy.
    ''' </summary>
    Private ll As LoadingSet
    Friend UseExternalIceDLL As Boolean = False

    Private Loadings As New List(Of LoadingSet)
    Private Structure LoadingSet
        Dim label As String
        Dim Dens As Single      'lb/ft^3
        Dim Thick As Single     'in
    End Structure

    Friend Function CalcIceLoading(ByRef params As Structures.modStructures.CondParameters) As (Diam As Single, Mass As Single)

        Dim OrigDiam As Single = params.Diam
        Dim OrigMass As Single = params.Mass

        'calc the ice-covered (modified) diameter and mass using external dll if present
        Dim iceDiam As Single
        Dim iceMass As Single
        If UseExternalIceDLL Then

            Dim iceClass As String = ""
            Dim possibleClasses As System.Type()
            Dim strAppPath As String = My.Application.Info.DirectoryPath
            Dim anIceLoadingAssembly As Assembly
            Dim strFileName As String = strAppPath & "\ice.dll"
            anIceLoadingAssembly = System.Reflection.Assembly.LoadFile(strFileName)
            possibleClasses = anIceLoadingAssembly.GetTypes

            For Each possibleClass As System.Type In possibleClasses
                ' The first type whose full name contains this text is used.
                If InStr(possibleClass.FullName, "IceLoading.IceLoading", CompareMethod.Text) > 0 Then
                    iceClass = possibleClass.FullName
                    Exit For
                End If
            Next

            Dim IceobjType As System.Type
            IceobjType = anIceLoadingAssembly.GetType(iceClass)
            Dim wObject As Object = Activator.CreateInstance(IceobjType)
            ' Arguments follow the local Diameter and Mass order: loading label, mass, diameter,
            ' partial fraction. The Object result is converted to Single implicitly.
            iceDiam = IceobjType.GetMethod("Diameter").Invoke(wObject, New Object() {modCommonAPI_model.mAPICommon.Loading, OrigMass, OrigDiam, modCommonAPI_model.ThisSpanPartialIce})
            iceMass = IceobjType.GetMethod("Mass").Invoke(wObject, New Object() {modCommonAPI_model.mAPICommon.Loading, OrigMass, OrigDiam, modCommonAPI_model.ThisSpanPartialIce})
        Else
            iceDiam = Diameter(modCommonAPI_model.mAPICommon.Loading, OrigMass, OrigDiam, modCommonAPI_model.ThisSpanPartialIce)
            iceMass = Mass(modCommonAPI_model.mAPICommon.Loading, OrigMass, OrigDiam, modCommonAPI_model.ThisSpanPartialIce)
        End If

        Return (Diam:=iceDiam, Mass:=iceMass)
    End Function

    Private Function Diameter(LoadingSetting As String, OrigMass As Single, OrigDiam As Single, mPartial As Single) As Single
        Try
            LoadLoadings()
            Dim wL As LoadingSet
            ' If no label matches, wL keeps the last case read; with an empty list it stays all
            ' zeros.
            For Each wL In Loadings
                If wL.label = LoadingSetting Then
                    Exit For
                End If
            Next
            Dim t As Single = Conv_in2mm(wL.Thick, True)              'thickness in mm 

            ' Annulus area pi*((r+t)^2-r^2) with r = OrigDiam/2. For example, 20 mm and t = 12.7
            ' mm give about 1304.7 mm^2.
            Dim iceArea As Single = Math.PI * (2 * OrigDiam / 2 * t + t ^ 2)   'ice area

            ' Solves pi*((r+x)^2-r^2) = mPartial*iceArea for the radial thickness x. So mPartial =
            ' 1 gives x = t and 0 gives x = 0.
            Dim newR0 As Single = Math.Sqrt((2 * Math.PI * OrigDiam / 2) ^ 2 + 4 * mPartial * iceArea * Math.PI) / (2 * Math.PI) - OrigDiam / 2

            Diameter = Math.Round(OrigDiam + 2 * newR0, 3)
        Catch ex As Exception
            ' After the message the function returns 0, since Diameter was never assigned.
            MsgBox("Error " & ex.Message & vbCrLf & "in Ice Loading", vbCritical, "Ice DLL")
        End Try
    End Function

    Private Function Mass(LoadingSetting As String, OrigMass As Single, OrigDiam As Single, mPartial As Single) As Single
        LoadLoadings()
        Dim wL As LoadingSet
        For Each wL In Loadings
            If wL.label = LoadingSetting Then
                Exit For
            End If
        Next

        Dim iceDens As Single = Conv_lbpft32kgpm3(wL.Dens)
        Dim iceThick As Single = Conv_in2mm(wL.Thick, True)              'thickness in mm 
        Dim iceArea As Single = Math.PI * (2 * OrigDiam / 2 * iceThick + iceThick ^ 2)   'ice area

        ' mm^2 times kg/m^3 times 1e-6 gives kg per metre of conductor.
        Dim massPartialIce As Single = mPartial * iceArea * iceDens * 0.000001

        Return Math.Round(OrigMass + massPartialIce, 3)
    End Function


    Private Sub LoadLoadings()
        Dim thisCase As String

        ' Cleared first so repeated calls reflect current options without duplicating cases.
        Loadings.Clear()

        For i As Int16 = 1 To 4
            Dim CaseKey As String = "icelabel" & i.ToString
            thisCase = clspnwmodel.GetPnWOpt("sagten", CaseKey, "")

            ' Slots with an empty label are skipped, so the list can hold fewer than four cases.
            If thisCase.Length > 0 Then
                ll.label = thisCase
                CaseKey = "icedensity" & i.ToString
                thisCase = clspnwmodel.GetPnWOpt("sagten", CaseKey, "")
                ' The option text is converted to Single implicitly.
                ll.Dens = thisCase

                CaseKey = "icethickness" & i.ToString
                thisCase = clspnwmodel.GetPnWOpt("sagten", CaseKey, "")
                ll.Thick = thisCase

                Loadings.Add(ll)
            End If
        Next

    End Sub

End Module
