''' <summary>
''' Entry to the stress-strain sag-tension window (frmSagTenUS) for the segments, tipload and
''' host windows. The properties hand the caller's values to the window through modVariables; after
''' the window closes, Temp_Tens holds the rows the user returned (Nothing if none were returned)
''' and XMLcontents the window's state for the next call.
''' </summary>
Public Class clsCT1

    Public Sub New(TrialMode As Boolean, Optional api As clspnwmodel = Nothing)
        modVariables.TrialMode = TrialMode
        apim = api
        mMES = 0
        mInclinedFt = 0
        mDefCond = ""
        mUseForSegment = False
        mUseforTipload = False
        mXMLcontents = ""
    End Sub

    Public Property MES As Single
        Get
            Return mMES
        End Get
        Set(value As Single)
            mMES = value
        End Set
    End Property

    Public Property InclinedFt As Single
        Get
            Return mInclinedFt
        End Get
        Set(value As Single)
            mInclinedFt = value
        End Set
    End Property

    Public Property DefCond As String
        Get
            Return mDefCond
        End Get
        Set(value As String)
            mDefCond = value
        End Set
    End Property

    Public Property UseForSegment As Boolean
        Get
            Return mUseForSegment
        End Get
        Set(value As Boolean)
            mUseForSegment = value
        End Set
    End Property

    Public Property UseForTipload As Boolean
        Get
            Return mUseforTipload
        End Get
        Set(value As Boolean)
            mUseforTipload = value
        End Set
    End Property

    Public Property XMLcontents As String
        Get
            Return mXMLcontents
        End Get
        Set(value As String)
            mXMLcontents = value
        End Set
    End Property

    Public ReadOnly Property Temp_Tens As Dictionary(Of String, Object)
        Get
            Return TempTens
        End Get
    End Property

    ''' <summary>
    ''' Opens the window, modal when ShowModal is True (the caller then reads Temp_Tens).
    ''' </summary>
    Public Sub ShowTheUI(ShowModal As Boolean)
        TempTens = Nothing
        Dim frm As New frmSagTenUS
        If ShowModal Then
            frm.ShowDialog()
        Else
            frm.Show()
        End If
    End Sub

    ''' <summary>
    ''' The calculation is made in the window: the same as ShowTheUI.
    ''' </summary>
    Public Sub DoCalcs(ShowModal As Boolean)
        ShowTheUI(ShowModal)
    End Sub

End Class
