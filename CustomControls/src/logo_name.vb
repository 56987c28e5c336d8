''' <summary>
''' The maker's logo, placed in a corner of the module windows. The picture is the control's background
''' image, from its resources.
''' </summary>
Public Class logo_name
    Inherits UserControl

    Public Sub New()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(logo_name))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), Image)
        Me.BackgroundImageLayout = ImageLayout.Zoom
    End Sub

End Class
