' Stands in for the two controls of the Extended WPF Toolkit (Xceed.Wpf.Toolkit) that the poles
' window uses; the toolkit is not served here. Only the members its callers use are written.
<Assembly: Markup.XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/toolkit", "Xceed.Wpf.Toolkit")>

''' <summary>
''' A colour choice: setting SelectedColor raises SelectedColorChanged with the old and new colour.
''' </summary>
Public Class ColorPicker
    Inherits Control

    Public Shared ReadOnly SelectedColorProperty As DependencyProperty = DependencyProperty.Register("SelectedColor", GetType(Color?), GetType(ColorPicker),
        New PropertyMetadata(Nothing, Sub(d, e) CType(d, ColorPicker).RaiseEvent(New RoutedPropertyChangedEventArgs(Of Color?)(e.OldValue, e.NewValue, SelectedColorChangedEvent))))

    Public Shared ReadOnly SelectedColorChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedColorChanged", RoutingStrategy.Bubble,
        GetType(RoutedPropertyChangedEventHandler(Of Color?)), GetType(ColorPicker))

    Public Property SelectedColor As Color?
        Get
            Return CType(GetValue(SelectedColorProperty), Color?)
        End Get
        Set(value As Color?)
            SetValue(SelectedColorProperty, value)
        End Set
    End Property

    Public Custom Event SelectedColorChanged As RoutedPropertyChangedEventHandler(Of Color?)
        AddHandler(value As RoutedPropertyChangedEventHandler(Of Color?))
            [AddHandler](SelectedColorChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedPropertyChangedEventHandler(Of Color?))
            [RemoveHandler](SelectedColorChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedPropertyChangedEventArgs(Of Color?))
            [RaiseEvent](e)
        End RaiseEvent
    End Event
End Class

''' <summary>
''' A list whose items are ticked on and off; SelectedItems holds the ticked ones.
''' </summary>
Public Class CheckListBox
    Inherits ListBox

    Public Sub New()
        SelectionMode = SelectionMode.Multiple
    End Sub
End Class
