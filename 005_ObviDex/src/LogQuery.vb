' Tracks the state of one log query for a sheet panel. It holds an optional execution request plus
' local flags for cancellation, expiry and a captured exception, and derives the start time,
' completion and running status from them. Until a request is assigned, the query is
' uninitialized: its start time is the construction time and it cannot count as executed.
Imports ValmeZo.Tables
Imports ValmeZo
Imports RenreVo
Imports ValmeZo.Sheets
Imports ValmeZo.Sheets.Panels

Public Class LogQuery

    Private _SheetName As String
    Private _PanelName As String
    Private _RenreVoExecutionRequest As Common.RenreVoExecutionRequest
    Private _Exception As Exception
    Private _Cancelled As Boolean
    Private _Expired As Boolean
    ''' <summary>
    ''' Set once in the constructor and used as the start time only while no request is assigned.
    ''' </summary>
    Private ReadOnly _StartDate As Date

    Public Sub New()
        Me.Cancelled = False
        Me.Expired = False
        _StartDate = Date.Now
    End Sub

    Public Property SheetName As String
        Set(value As String)
            _SheetName = value
        End Set
        Get
            Return _SheetName
        End Get
    End Property

    Public Property PanelName As String
        Set(value As String)
            _PanelName = value
        End Set
        Get
            Return _PanelName
        End Get
    End Property

    Public Property RenreVoExecutionRequest As Common.RenreVoExecutionRequest
        Set(value As Common.RenreVoExecutionRequest)
            _RenreVoExecutionRequest = value
        End Set
        Get
            Return _RenreVoExecutionRequest
        End Get
    End Property

    Public Property Exception As Exception
        Set(value As Exception)
            _Exception = value
        End Set
        Get
            Return _Exception
        End Get
    End Property

    Public Property Cancelled As Boolean
        Set(value As Boolean)
            _Cancelled = value
        End Set
        Get
            Return _Cancelled
        End Get
    End Property

    Public Property Expired As Boolean
        Set(value As Boolean)
            _Expired = value
        End Set
        Get
            Return _Expired
        End Get
    End Property

    Public ReadOnly Property IsInitialized As Boolean
        Get
            ' True whenever a request object is present, whatever its contents.
            Return RenreVoExecutionRequest Is Nothing = False
        End Get
    End Property

    Public ReadOnly Property RenreVo As String
        Get
            ' The null-conditional access yields Nothing while no request is set.
            Return RenreVoExecutionRequest?.RenreVo
        End Get
    End Property

    Public ReadOnly Property FechaInicio As Date
        Get
            ' Once a request exists, its creation date replaces the construction time, so the
            ' reported start can change after assignment.
            If IsInitialized Then
                Return RenreVoExecutionRequest.CreationDate
            End If
            Return _StartDate
        End Get
    End Property

    Public ReadOnly Property Ejecutado As Boolean
        Get
            Return IsInitialized AndAlso RenreVoExecutionRequest.IsEnded
        End Get
    End Property

    Public ReadOnly Property Ejecutando As Boolean
        Get
            ' Expired is not checked here, and an uninitialized query counts as running.
            Return Exception Is Nothing AndAlso Cancelled = False AndAlso Ejecutado = False
        End Get
    End Property

    Public Sub Cancelar()
        ' Only sets the flag, which makes Ejecutando false.
        Me.Cancelled = True
    End Sub

End Class
