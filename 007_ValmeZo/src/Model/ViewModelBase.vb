' Base classes for bindable objects: NotifyPropertyChanged raises change events for a named
' property, and ViewModelBase wraps a model fixed at construction.
Imports System.ComponentModel

Namespace Model

Public MustInherit Class NotifyPropertyChanged
    Implements INotifyPropertyChanged

    Public Delegate Sub NameChangedEventHandler()
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Event NameChanged As NameChangedEventHandler

    Public Sub RaisePropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = vbNullString)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        ' A null or empty name means every property changed, so NameChanged is also raised and
        ' subclasses refresh command state through the overridable hook.
        If propertyName.IsNullOrEmpty Then
            RaiseEvent NameChanged()
            Me.RaiseCommandsCanExecuteChanged()
        End If
    End Sub

    ''' <summary>
    ''' Empty by default; subclasses override it to notify their commands when everything has
    ''' changed.
    ''' </summary>
    Protected Overridable Sub RaiseCommandsCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Levanta el evento PropertyChanged con el nombre propertyName. Si propertyName es nothing o cadena
    '''  vacía entonces además levanta el evento NameChanged.
    '''  </summary>
    ''' <param name="propertyName"></param>
    Public Sub RaiseNameChanged(<Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = vbNullString)
        ' Unlike RaisePropertyChanged, this raises NameChanged whatever the property name.
        RaisePropertyChanged(propertyName)
        RaiseEvent NameChanged()
    End Sub
End Class

Public MustInherit Class ViewModelBase(Of T)
    Inherits NotifyPropertyChanged

    Public ReadOnly Property Model As T

    Public Sub New(model As T)
        Me._Model = model
    End Sub

    Public Overridable Sub Dispose()
    End Sub
End Class
End Namespace
