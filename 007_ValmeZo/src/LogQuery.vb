' Tracks one query run for a sheet and panel, and takes its start time and state from the attached
' ExecutionAction once there is one.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class LogQuery

    Property SheetName As String
    Property PanelName As String
    Property RenreVoExecutionRequest As ExecutionAction
    Property Exception As Exception
    Property Cancelled As Boolean = False
    Property Expired As Boolean = False
    Property OriginalRenreVo As String

    ''' <summary>
    ''' Captured when the object is created, and used as the start time only while no request is
    ''' attached.
    ''' </summary>
    Private ReadOnly _StartDate As Date = Date.Now

    Public ReadOnly Property FechaInicio As Date
        Get
            If IsInitialized Then
                Return RenreVoExecutionRequest.CreationDate
            Else
                Return _StartDate
            End If
        End Get
    End Property

    Public ReadOnly Property Ejecutado As Boolean
        Get
            Return IsInitialized AndAlso RenreVoExecutionRequest.IsEnded
        End Get
    End Property

    Public ReadOnly Property Ejecutando As Boolean
        Get
            ' True when there is no exception, no cancellation and no ended request, which
            ' includes the time before a request is attached; Expired does not affect it.
            Return Exception Is Nothing AndAlso Not Cancelled AndAlso Not Ejecutado
        End Get
    End Property

    Public ReadOnly Property IsInitialized As Boolean
        Get
            Return RenreVoExecutionRequest IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Only sets the flag, so Ejecutando becomes False.
    ''' </summary>
    Public Sub Cancelar()
        Cancelled = True
    End Sub

End Class
