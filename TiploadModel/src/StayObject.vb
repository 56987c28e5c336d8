''' <summary>
''' Base for items attached to a pole at a height and direction; stays add a wire code and ground
''' angle, and fixed loads add a load value.
''' </summary>
Public Class AttachedObject
    Public AttachHt As Single
    Public Direction As Single
    Public Code As String
    Public Include As Boolean
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Clear leaves the item included, unlike a new instance, whose Include starts as False.
    ''' </summary>
    Public Sub Clear()
        Me.AttachHt = 0.0F
        Me.Direction = 0.0F
        Me.Code = ""
        Me.Include = True
    End Sub
End Class
Public Class StayObject
    Inherits AttachedObject
    Private _AngletoGround As Single
    Public WireCode As String 'this is a stay with a 1/C 4  AA 6400-H1 wire data sheet
    Property AngletoGround As Single
        Get
            Return _AngletoGround
        End Get
        Set(value As Single)
            _AngletoGround = value
        End Set
    End Property
End Class
Public Class FixedLoad
    Inherits AttachedObject
    Public Load As Single
End Class
