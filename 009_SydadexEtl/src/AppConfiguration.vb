' Holds the user's view and grid settings. The selected view is stored as a name string and
' resolved to one of the AvailableViews singletons when read, so a stored name is turned back into
' a view object. Each grid has its own column collection, which starts with its defaults.
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Class AppConfiguration
    Implements IAppConfiguration

    Private _SelectedViewName As String
    ''' <summary>
    ''' This is the cached view that the getter compares against the stored name; it starts as
    ''' Tables.
    ''' </summary>
    Private _SelectedView As AvailableViews.AvailableView = AvailableViews.Tables

    Property SelectedViewName As String Implements IAppConfiguration.SelectedViewName
        Get
            Return _SelectedViewName
        End Get
        Set(value As String)
            _SelectedViewName = value
        End Set
    End Property

    Property SelectedView As AvailableViews.AvailableView
        Get
            ' When the name no longer matches the cached view, it is resolved again through the
            ' setter. For example, name "Jobs" with Tables cached gives Jobs. An unknown name
            ' makes FromId return Nothing, which the setter replaces with Tables, and it rewrites
            ' the name to "Tables".
            If Not _SelectedViewName.EsEquivalente(_SelectedView.Id) Then
                SelectedView = AvailableViews.FromId(SelectedViewName)
            End If
            Return _SelectedView
        End Get
        Set(value As AvailableViews.AvailableView)
            ' A null view becomes Tables, so the getter never returns Nothing and the name always
            ' matches a real view Id.
            If value Is Nothing Then value = AvailableViews.Tables
            SelectedViewName = value.Id
            _SelectedView = value
        End Set
    End Property

    Property PreviewLocation As PreviewLocation = Etl.PreviewLocation.Right Implements IAppConfiguration.PreviewLocation

    Public Property TableColumns As New TableColumns Implements IAppConfiguration.TableColumns
    Public Property ProcedureColumns As New ProcedureColumns Implements IAppConfiguration.ProcedureColumns
    Public Property OtherColumns As New OtherColumns Implements IAppConfiguration.OtherColumns
    Public Property FileColumns As New FileColumns Implements IAppConfiguration.FileColumns
    Public Property ImplementationColumns As New ImplementationColumns Implements IAppConfiguration.ImplementationColumns
    Public Property JobColumns As New JobColumns Implements IAppConfiguration.JobColumns
End Class
End Namespace
