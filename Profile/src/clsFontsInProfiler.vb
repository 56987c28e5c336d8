''' <summary>
''' Picks text heights and a line type for profile drawings from MaxLength, a shared value set by
''' the caller. CCTLabel returns 1 below 100 and 2 otherwise. Spans, IDlabels and ltDash compare
''' against the "lengthforscaling" profiler option, read again on every get. For example, with
''' MaxLength 80 and the option at 100, Spans gives 1.5, IDlabels gives 2 and ltDash gives the
''' ltDash12 value. At 150 they give 3, the "poletextht" option and the ltDash1 value. ltDash1 and
''' ltDash12 are write-only, so set them before reading ltDash.
''' </summary>
Public Class clsFontsInProfiler

    Public Shared MaxLength As Single

    Public Shared ReadOnly Property CCTLabel() As Single
        Get
            Select Case MaxLength
                Case Is < 100 : Return 1
                Case Else : Return 2
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property Spans() As Single
        Get
            Select Case MaxLength
                Case Is < CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "lengthforscaling", "100")) : Return 1.5
                Case Else : Return 3
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property IDlabels() As Single
        Get
            Select Case MaxLength
                Case Is < CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "lengthforscaling", "100")) : Return 2
                Case Else : Return CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "poletextht", "3"))
            End Select
        End Get
    End Property

    Private Shared _ltDash1 As Integer
    Public Shared WriteOnly Property ltDash1 As Integer
        Set(value As Integer)
            _ltDash1 = value
        End Set
    End Property

    Private Shared _ltDash12 As Integer
    Public Shared WriteOnly Property ltDash12 As Integer
        Set(value As Integer)
            _ltDash12 = value
        End Set
    End Property

    Public Shared ReadOnly Property ltDash() As Single
        Get
            Select Case MaxLength
                Case Is < CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "lengthforscaling", "100")) : Return _ltDash12
                Case Else : Return _ltDash1
            End Select
        End Get
    End Property
End Class
