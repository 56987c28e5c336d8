Imports System.Windows.Controls
Imports WPFCustom

Partial Public Class TiploadMainWindow
    Inherits System.Windows.Window

#Region "XAML"

#End Region

End Class
