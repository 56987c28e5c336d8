' Holds module-wide calculation settings that other classes read directly, such as mStep and
' mReductionSide, plus lookup helpers. ModWindPress scales a wind pressure by terrain, drag and
' span reduction factors. mCondParams fetches conductor data and, when an ice loading is active,
' adjusts diameter and mass through a type loaded by reflection from ice.dll. Structure lookups
' and database reloads are routed to the shared APICommon instance. Option Compare Text makes the
' string comparisons here, such as the ice label match, case-insensitive.
Option Compare Text

Imports System.Drawing
Imports Structures

Module modMisc
    Friend mAPICommon As New APICommon.clsAPICommon
    ''' <summary>
    ''' Supplies the span reduction factor and the PnW options used below.
    ''' </summary>
    Private api As New clsBririRex
    Public mDragFactorCond As Single
    Public mTerrainFactor As Single
    Public mDragFactorPole As Single
    Public mSRF As String
    Public DBName As String
    Public mReductionTension As Short
    Public mReductionSide As Short
    Public mStep As Short
    Public mSecurityCode As String
    Public mWindPressOnPole As Single
    Public mWindPressOnConds As Single
    Public mSecurityOK As Boolean
    Public mLoading As String
    Public mFtfactor As Single
    Public mWnfactor As Single
    Public mGsfactor As Single
    Public mGcfactor As Single
    Public mWindPressPlant As Single
    Public mNumstays As Short
    'these variables will be defined in subs like pencil and bolt pole types
    'and filled out in load conductors
    Friend mStay1_attht As Single
    Friend mStay1_angle As Single
    Friend mStay1_dir As Single
    Friend mStayWire1 As String
    Friend mStayWire2 As String
    Friend mStay2_attht As Single
    Friend mStay2_angle As Single
    Friend mStay2_dir As Single
    Public mStressStrainData As Collection = New Collection()
    Public mTemp As Single
    Friend SelectedCond As String
    Public numCircs As Short
    Public mPoleTop As Single
    ''' <summary>
    ''' Passed as the partial ice value to the ice type, so set it for the current span before
    ''' calling mCondParams.
    ''' </summary>
    Friend ThisSpanPartialIce As Single
    Friend cn2 As System.Data.OleDb.OleDbConnection
    Friend SaveCalcs As Boolean
    Friend SheetName As String
    Friend mFoundationStrength As Single
    ''' <summary>
    ''' For example 500 with terrain 1.0, drag 1.2 and a reduction factor of 0.8 gives 480;
    ''' TensionForSection passes "tension" as the first spare argument.
    ''' </summary>
    Public Function ModWindPress(ByVal original As Single, ByVal Spanlen As Single, ByVal TensionForSection As Boolean) As Single
        ModWindPress = original * mTerrainFactor * mDragFactorCond
        If TensionForSection Then
            ModWindPress = ModWindPress * api.GetSRF(mSRF, Spanlen, "tension", "")
        Else
            ModWindPress = ModWindPress * api.GetSRF(mSRF, Spanlen, "", "")
        End If
    End Function
    ''' <summary>
    ''' Returns the stored conductor unchanged when mLoading is empty, "none" or not one of the
    ''' configured ice labels; an unknown code shows a message and returns the default value.
    ''' </summary>
    Public Function mCondParams(ByVal sCode As String) As CondParameters
        Dim aCond As CondParameters
        Dim symClassName As String = Nothing
        Try
            If clsBririRex.CondDB.Contains(sCode) Then
                aCond = clsBririRex.CondDB(sCode)
                'now retrieve the codes with ice loading if loading is not ""
                If mLoading = "" Or LCase(mLoading) = "none" Or IsNothing(mLoading) Or Not LoadingExists() Then
                    mCondParams = aCond
                    Exit Function
                End If
                ' The assembly is loaded from the application folder on every call that applies
                ' ice.
                Dim ice0 As String = My.Application.Info.DirectoryPath + "\" + "ice.dll"
                Dim iceAssembly As Reflection.Assembly
                iceAssembly = Reflection.Assembly.LoadFile(ice0)
                Dim aType As System.Type
                ' Takes the first type whose full name contains the text, ignoring case.
                For Each aType In iceAssembly.GetTypes
                    If InStr(aType.FullName, "IceLoading.IceLoading", CompareMethod.Text) > 0 Then
                        symClassName = aType.FullName
                        Exit For
                    End If
                Next
                ' Both the original diameter and mass are kept so that the Mass call receives the
                ' unadjusted diameter, not the new one.
                Dim oDiam As Single = aCond.Diam
                Dim oMass As Single = aCond.Mass
                Dim NewDiam As Single
                Dim newMass As Single
                Dim symClassReference As System.Type = iceAssembly.GetType(symClassName)
                Dim symInstance As Object = Activator.CreateInstance(symClassReference)
                ' Methods are found by name and invoked late-bound, so their parameter order must
                ' match the IceLoading interface.
                NewDiam = symClassReference.GetMethod("Diameter").Invoke(symInstance, New Object() {mLoading, oMass, oDiam, ThisSpanPartialIce})
                aCond.Diam = NewDiam
                newMass = symClassReference.GetMethod("Mass").Invoke(symInstance, New Object() {mLoading, oMass, oDiam, ThisSpanPartialIce})
                aCond.Mass = newMass
                mCondParams = aCond
            Else
                MsgBox("Conductor " & sCode & " not found", MsgBoxStyle.Information, "Load Conductors")
            End If
        Catch ex As Exception
            ' Any failure, such as a missing DLL or no matching type, shows a message and returns
            ' aCond, which may already carry the new diameter without the new mass.
            MsgBox("Error in CondParams" & vbNewLine & ex.Message, MsgBoxStyle.Information, "Load Conductors")
            mCondParams = aCond
        End Try
    End Function

    ''' <summary>
    ''' Compares mLoading with the four labels icelabel1 to icelabel4 from the sagten options; an
    ''' exception counts as found, so ice is still applied.
    ''' </summary>
    Private Function LoadingExists() As Boolean
        Try
            Dim i As Int16
            For i = 1 To 4
                If api.GetPnWOpt("sagten", "icelabel" & i.ToString, "") = mLoading Then Return True
            Next
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function
    ''' <summary>
    ''' An unknown code shows a message and returns the default value.
    ''' </summary>
    Public Function PoleParams(ByVal sCode As String) As StructParameters

        If clsBririRex.StructuresDB.Contains(sCode) Then
            Dim aPole As StructParameters = clsBririRex.StructuresDB(sCode)
            PoleParams = aPole
        Else
            MsgBox(sCode & " not found")
        End If

    End Function
    Private Function OptField(ByVal dt0 As DataTable, ByVal dr0 As DataRow, _
                            ByVal sField As String, Optional ByVal Numerical As Boolean = False, Optional ByVal Bool As Boolean = False _
                            , Optional ByVal Defv As String = "") As String
        Return APICommon.clsAPICommon.OptField(dt0, dr0, sField, Numerical, Bool, Defv)
    End Function
    Public Function LoadDBsFromXML_reload() As Boolean
        Return mAPICommon.LoadDBsfromXML(False)
    End Function
    Friend Sub ClearCollections()
        mAPICommon.ClearCollections()
    End Sub
    ''' <summary>
    ''' Looks for the icon resource named after the entry assembly; returns Nothing when it is
    ''' absent or loading fails.
    ''' </summary>
    Public Function mFormIcon() As Object
        Try
            Dim thisExe As System.Reflection.Assembly
            thisExe = System.Reflection.Assembly.GetEntryAssembly()
            Dim iconExe As String = thisExe.GetName().Name.ToString
            Dim file As System.IO.Stream
            file = thisExe.GetManifestResourceStream(iconExe & ".pnw7-3.ico")
            If Not IsNothing(file) Then
                Dim Ret As New Icon(file)
                file.Close()
                Return Ret
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' retrieve POlES based on type1 and places results in dr
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="type1"></param>
    ''' <remarks></remarks>
    Friend Function mRetrievePoleTypeFromCollection(ByVal dt As DataTable, ByVal type1 As String) As DataRow
        Return mAPICommon.RetrievePoleTypeFromCollection(dt, type1)
    End Function
    ''' <summary>
    ''' Reads StructuresDB_orig rather than StructuresDB, and the row is made from dt's schema but
    ''' never added to dt; a missing column throws, which shows a message and returns Nothing.
    ''' </summary>
    Friend Function mRetrievePoleTypeFromCollection0(ByVal dt As DataTable, ByVal type1 As String) As DataRow
        Dim dr As DataRow = dt.NewRow
        Try
            If Structures.modDBs.StructuresDB_orig.Contains(type1) Then
                Dim aStruct As StructParameters = Structures.modDBs.StructuresDB_orig(type1)
                dr("deflength") = aStruct.defLength
                dr("defsunk1") = aStruct.defSunk1
                dr("defheight") = aStruct.defHeight
                dr("code") = aStruct.code
                dr("weightTotal") = aStruct.weightTotal
                dr("limitnowind") = aStruct.limitnowind
                dr("limitwind1") = aStruct.limitwind1
                dr("limitwind2") = aStruct.limitwind2
                dr("limitultimate") = aStruct.limitultimate
                dr("limitultimatetrans") = aStruct.limitTrans
                dr("limitdownult") = aStruct.limitdownult
                dr("geometry") = aStruct.geometry
                dr("setname") = aStruct.setName
                dr("diamavlong") = aStruct.diamAvLong
                dr("diamButtLong") = aStruct.diamButtLong
                dr("diamTipLong") = aStruct.diamTipLong
                dr("diamGLLong") = aStruct.diamGLLong
                Return dr
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function
End Module
