Imports Sydadex.Sql

Public Delegate Sub ProjectConnectionChangedEventHandler(sender As Proyecto, e As ProjectConnectionChangedEventArgs)

''' <summary>
''' The project's current connection after and before the change.
''' </summary>
Public Class ProjectConnectionChangedEventArgs
    Inherits EventArgs

    Public ReadOnly Property NewConnection As IDataSource
    Public ReadOnly Property OldConnection As IDataSource

    Public Sub New(newConnection As IDataSource, oldConnection As IDataSource)
        Me.NewConnection = newConnection
        Me.OldConnection = oldConnection
    End Sub
End Class
