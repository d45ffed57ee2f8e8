''' <summary>
''' Holds a dashboard and the exception raised for it, plus Handled and HasChangedCredentials flags
''' that an event handler can set.
''' </summary>
Public Class DashboardCatalogErrorEventArgs
    Inherits System.EventArgs

    Public ReadOnly Property Dashboard As Dashboard

    Public ReadOnly Property Exception As Exception

    Public Property Handled As Boolean

    Public Property HasChangedCredentials As Boolean
     

    Public Sub New(dashboard As Dashboard, ex As Exception)
        Me._Dashboard = dashboard
        Me._Exception = ex
    End Sub

End Class
