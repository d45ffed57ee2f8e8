' Wraps one IDataSource for display, exposing its name, whether it is the default or the current
' connection, and 16 and 32 pixel icons taken from the source's type. Both flags are worked out by
' comparing names against state held in the owning DataSourcesViewModelCollection. The collection
' calls the two Raise methods whenever that state changes, so bindings re-read the flags and
' icons.
Imports System.Windows.Media
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Class DataSourceViewModel
    Inherits NotifyPropertyChanged

    Public ReadOnly Property Name As String
        Get
            Return DataSource.Name
        End Get
    End Property

    Private _DataSource As IDataSource
    Public ReadOnly Property IsDefault As Boolean
        Get
            ' Matching is by name, not by reference, so any source whose name equals the default
            ' name reports True.
            Return Me.DataSource.Name = Me.Collection.DefaultConnectionName
        End Get
    End Property

    Public ReadOnly Property IsCurrentConnection As Boolean
        Get
            ' The null-conditional keeps this from throwing while no current connection is set.
            Return Me.DataSource.Name = Me.Collection.CurrentConnection?.Name
        End Get
    End Property

    Public ReadOnly Property Icon16 As ImageSource
        Get
            Dim result As ImageSource = Me.DataSource.GetType.Image16
            ' The default source gets a marker drawn over the corner of its type icon.
            If IsDefault Then
                result = result.AddImageAtCorner(Recursos.BitmapImage("/Resources/img/16x16/new_mark.png"))
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property Icon32 As ImageSource
        Get
            Dim result As ImageSource = Me.DataSource.GetType.Image32
            ' Same as Icon16, but the marker is still the 16x16 image, drawn over the 32 pixel
            ' base.
            If IsDefault Then
                result = result.AddImageAtCorner(Recursos.BitmapImage("/Resources/img/16x16/new_mark.png"))
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property DataSource As IDataSource
        Get
            Return _DataSource
        End Get
    End Property


    ''' <summary>
    ''' Owner whose DefaultConnectionName and CurrentConnection the flags are compared against.
    ''' </summary>
    Private ReadOnly Collection As DataSourcesViewModelCollection
    Public Sub New(ds As IDataSource, collection As DataSourcesViewModelCollection)
        Me._DataSource = ds
        Me.Collection = collection
    End Sub


    ''' <summary>
    ''' Icon16 and Icon32 are raised too because both getters depend on IsDefault.
    ''' </summary>
    Public Sub RaiseIsDefaultPropertyChanged()
        MyBase.RaisePropertyChanged(NameOf(IsDefault))
        MyBase.RaisePropertyChanged(NameOf(Icon16))
        MyBase.RaisePropertyChanged(NameOf(Icon32))
    End Sub

    Public Sub RaiseIsCurrentConnectionPropertyChanged()

        MyBase.RaisePropertyChanged(NameOf(IsCurrentConnection))
    End Sub

End Class
End Namespace
