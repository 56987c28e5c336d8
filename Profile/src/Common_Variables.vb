' Centralises the profile program's shared state behind module-level members, so callers use one
' name while the values live in ProfileFunctions.modCommonStuff, ProfileFunctions.modDXFstuff and
' ProfilerTables3.modProfilerTables3. Most properties only forward get and set to those modules,
' so a change made through either side is seen by the other. The DXF scale and filename properties
' reach one step further into the current DXFfile object, so DXFfile has to be assigned before any
' of them is used. The remaining fields are plain storage for form instances, Lcad event handles,
' a flag and a table name.
Imports System.Data
Module Common_Variables
    Friend Property CCTSegs As Collection
        Get
            Return ProfileFunctions.modCommonStuff.CCTsegs
        End Get
        Set(value As Collection)
            ProfileFunctions.modCommonStuff.CCTsegs = value
        End Set
    End Property
    Friend Property collCCTlabels As Collection
        Get
            Return ProfileFunctions.modCommonStuff.collCCTlabels
        End Get
        Set(value As Collection)
            ProfileFunctions.modCommonStuff.collCCTlabels = value
        End Set
    End Property
    '
    Friend DropPole As Boolean
    '
    Public Property PolesDet As Collection
        Get
            Return ProfilerTables3.modProfilerTables3.PolesDet
        End Get
        Set(value As Collection)
            ProfilerTables3.modProfilerTables3.PolesDet = value
        End Set
    End Property
    '
    Public Property ds_Prof As System.Data.DataSet
        Get
            Return ProfilerTables3.modProfilerTables3.ds_Prof
        End Get
        Set(value As System.Data.DataSet)
            ProfilerTables3.modProfilerTables3.ds_Prof = value
        End Set
    End Property
    Friend CondTableName As String
    '
    Friend Polesform As frmPoles
    Friend SegForm As frmSegment
    '
    Friend TheProfForm As frmProfile
    Friend EventEntErase As Lcad.F_ENTERASE
    Friend EventMouseMove As Lcad.F_MOUSEMOVE
    '
    Friend Property DXFfile As clsDXF.clsDXF
        Get
            Return ProfileFunctions.modDXFstuff.DXFFile
        End Get
        Set(value As clsDXF.clsDXF)
            ProfileFunctions.modDXFstuff.DXFFile = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the object currently held by DXFfile rather than a value of its own, so
    ''' assigning a different DXFfile changes what this returns.
    ''' </summary>
    Friend Property Vs_DXF_ As Single
        Get
            Return DXFfile.Vs_DXF
        End Get
        Set(value As Single)
            DXFfile.Vs_DXF = value
        End Set
    End Property
    Friend Property Hs_DXF_ As Single
        Get
            Return DXFfile.Hs_DXF
        End Get
        Set(value As Single)
            DXFfile.Hs_DXF = value
        End Set
    End Property
    Friend Property DXFFilename_ As String
        Get
            Return DXFfile.DXFFilename
        End Get
        Set(value As String)
            DXFfile.DXFFilename = value
        End Set
    End Property
    '
    Friend Property Vs As Short
        Get
            Return ProfileFunctions.modCommonStuff.Vs
        End Get
        Set(value As Short)
            ProfileFunctions.modCommonStuff.Vs = value
        End Set
    End Property

    ''' <summary>
    ''' Reduces an RGB triple to one of the colour indices 0 to 6 by treating each channel as on
    ''' only when above 128; for example (255, 255, 0) gives 2 and (129, 0, 129) gives 6, while
    ''' (128, 128, 128) gives 0 because 128 is not above the threshold.
    ''' </summary>
    Friend Function ACADcol(ByVal iRed As Integer, ByVal iGreen As Integer, ByVal iBlue As Integer) As Integer
        Dim lcadCol As Integer = 0
        If iRed > 128 Then
            If iGreen > 128 Then
                If iBlue > 128 Then
                    'white
                    lcadCol = 0
                Else
                    'lime color = yellow + green = R + G
                    lcadCol = 2
                End If
            Else
                ' As in every branch, blue counts as on only above 128, so (200, 50, 128) gives 1
                ' while (50, 50, 128) gives 0.
                If iBlue > 128 Then
                    'violet color = red + blue
                    lcadCol = 6
                Else
                    'bright red
                    lcadCol = 1
                End If
            End If
        Else
            If iGreen > 128 Then
                If iBlue > 128 Then
                    'aqua color green + blue
                    lcadCol = 4
                Else
                    'bright green
                    lcadCol = 3
                End If
            Else
                If iBlue > 128 Then
                    'bright blue
                    lcadCol = 5
                Else
                    ' All channels off gives 0, the same index as white.
                    lcadCol = 0
                End If
            End If
        End If
        Return lcadCol
    End Function

End Module
