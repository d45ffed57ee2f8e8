' Holds the DataSourceViewModel items together with the state they compare against: the default
' connection name and the current connection. Each setter stores the value and then notifies every
' item, so every bound flag and icon refreshes. No setter compares against the old value, so
' assigning the same value still notifies all items.
Imports System.Collections.ObjectModel
Imports ValmeZo
Imports ValmeZo.Model
Imports DorsaVel

Namespace Sydadex.Etl
Public Class DataSourcesViewModelCollection
    Inherits ObservableCollection(Of DataSourceViewModel)


    Private _DefaultConnectionName As String
    Public Property DefaultConnectionName As String
        Get
            Return _DefaultConnectionName
        End Get
        Set(value As String)
            _DefaultConnectionName = value
            Me.ForEach(Sub(vm) vm.RaiseIsDefaultPropertyChanged())
        End Set
    End Property

    Private _CurrentConnection As Sql.IDataSource

    Public Property CurrentConnection As Sql.IDataSource
        Get
            Return _CurrentConnection
        End Get
        Set(value As Sql.IDataSource)
            _CurrentConnection = value
            Me.ForEach(Sub(vm) vm.RaiseIsCurrentConnectionPropertyChanged())
        End Set
    End Property

    Public Function GetConnectionViewModel(ds As Sql.IDataSource) As DataSourceViewModel
        ' Looks the item up by data source name and returns Nothing when no item matches.
        Return Me.FirstOrDefault(Function(vm) vm.DataSource.Name = ds?.Name)
    End Function
End Class
End Namespace
