''' <summary>
''' The WPF profile's calculations on a selection: the last two things picked in the drawing.
''' </summary>
Public Class clsProfileCalcs
    Private Structure SelItem
        Public [Type] As String
        Public X As Single
    End Structure
    Private ReadOnly LastSelected(1) As SelItem
    Private ReadOnly GroundLine As ProfileFunctions.GroundObject
    Private ReadOnly CCTsegs As Collection
    Private ReadOnly dt_poles, dt_ground, dt_objects As DataTable

    Public Sub New(_GroundLine As ProfileFunctions.GroundObject, _CCTsegs As Collection, _poles As DataTable, _gnd As DataTable, _objects As DataTable)
        GroundLine = _GroundLine
        CCTsegs = _CCTsegs
        dt_poles = _poles
        dt_ground = _gnd
        dt_objects = _objects
    End Sub

    ''' <summary>Slot 0 keeps the older pick, slot 1 the newer.</summary>
    Public Sub SaveSel(sType As String, Optional X As Single = 0)
        LastSelected(0) = LastSelected(1)
        LastSelected(1).Type = sType
        LastSelected(1).X = X
    End Sub
End Class
