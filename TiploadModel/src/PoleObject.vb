Public Class PoleObject
    Public AveDiam As Single
    Public Face As Single
    Public Flex As Single
    Public Height As Single 'pole height above ground
    Public ID As String 'pole number in tiplod data
    Public Length As Single 'pole length
    Public Orientation As Single 'orienation angle to x-axis
    Public Side As Single
    Public Sinking As Single
    Public PoleType As String
    Public Comment As String
    Public Round As Boolean
    Public _Class As String 'pole class for determining wind speed
    Public GndDiam As Single
    Public File As String 'file name for saving arrow info
    ''' <summary>
    ''' New leaves strings Nothing; Clear sets the main ones to empty.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Clear leaves Flex, Orientation, Round, _Class, GndDiam and File unchanged, so their values
    ''' carry over.
    ''' </summary>
    Public Sub Clear()
        Me.Height = 0.0F
        Me.AveDiam = 0.0F
        Me.Comment = ""
        Me.PoleType = ""
        Me.ID = ""
        Me.Sinking = 0.0F
        Me.Length = 0.0F
        Me.Face = 0.0F
        Me.Side = 0.0F
    End Sub
End Class
