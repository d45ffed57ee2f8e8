' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports DevExpress.Mvvm.UI.Interactivity

Namespace DevExpress.Mvvm.UI.Interactivity
    ''' <summary>
    ''' Behaviors added through Interaction.GetBehaviors are only collected. Nothing sets
    ''' AssociatedObject or calls OnAttached, and EventToCommand never listens to EventName or runs
    ''' Command, unlike DevExpress.
    ''' </summary>
    Public Class Behavior
        Inherits DependencyObject
        Public Property AssociatedObject As DependencyObject
        Protected Overridable Sub OnAttached()
        End Sub
        Protected Overridable Sub OnDetaching()
        End Sub
    End Class

    Public Class Behavior(Of T As DependencyObject)
        Inherits Behavior
        Public Shadows ReadOnly Property AssociatedObject As T
            Get
                Return TryCast(MyBase.AssociatedObject, T)
            End Get
        End Property
    End Class

    Public Class BehaviorCollection
        Inherits ObservableCollection(Of Behavior)
    End Class

    Public Class Interaction
        Public Shared ReadOnly BehaviorsProperty As DependencyProperty = DependencyProperty.RegisterAttached("Behaviors", GetType(BehaviorCollection), GetType(Interaction))
        Public Shared Function GetBehaviors(element As DependencyObject) As BehaviorCollection
            ' The first call creates the collection and stores it on the element, so later calls
            ' return that same collection.
            Dim behaviors = TryCast(element.GetValue(BehaviorsProperty), BehaviorCollection)
            If behaviors Is Nothing Then
                behaviors = New BehaviorCollection
                element.SetValue(BehaviorsProperty, behaviors)
            End If
            Return behaviors
        End Function
    End Class

End Namespace

Namespace DevExpress.Mvvm.UI
    Public Class EventToCommand
        Inherits Behavior(Of DependencyObject)
        Public Shared ReadOnly EventNameProperty As DependencyProperty = DependencyProperty.Register("EventName", GetType(String), GetType(EventToCommand))
        Public Property EventName As String
            Get
                Return GetValue(EventNameProperty)
            End Get
            Set(value As String)
                SetValue(EventNameProperty, value)
            End Set
        End Property
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(ICommand), GetType(EventToCommand))
        Public Property Command As ICommand
            Get
                Return GetValue(CommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(CommandProperty, value)
            End Set
        End Property
        Public Shared ReadOnly CommandParameterProperty As DependencyProperty = DependencyProperty.Register("CommandParameter", GetType(Object), GetType(EventToCommand))
        Public Property CommandParameter As Object
            Get
                Return GetValue(CommandParameterProperty)
            End Get
            Set(value As Object)
                SetValue(CommandParameterProperty, value)
            End Set
        End Property
    End Class

End Namespace

