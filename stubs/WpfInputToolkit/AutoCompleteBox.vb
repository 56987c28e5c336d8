' Stands in for the AutoCompleteBox of the WPF Toolkit (assembly System.Windows.Controls.Input.Toolkit),
' which no registry serves: an editable combo box over ItemsSource whose TextChanged event follows
' its text. Only the members the windows use are written.

Public Class AutoCompleteBox
    Inherits ComboBox

    Public Shared ReadOnly TextChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("TextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AutoCompleteBox))

    Public Sub New()
        IsEditable = True
    End Sub

    Public Custom Event TextChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](TextChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](TextChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)
        If e.Property Is TextProperty Then [RaiseEvent](New RoutedEventArgs(TextChangedEvent, Me))
    End Sub
End Class
