' Holds a named filter expression and an enabled flag, and stores the expression in Sydadex form
' so the typed Expression property returns the same object that was assigned through the
' interface. An instance gets its expression either from the constructor that takes one or from a
' single interface assignment after the parameterless constructor.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class FinalFilter
    Implements IFinalFilter

    Property Name As String Implements IFinalFilter.Name

    Private _Expression As SydadexExpression

    ''' <summary>
    ''' The expression can be set only once, and a second assignment throws NotExpectedException.
    ''' Any other IExpression is wrapped in a SydadexExpression first.
    ''' </summary>
    Private Property IFinalFilter_Expression As IExpression Implements IFinalFilter.Expression
        Get
            Return _Expression
        End Get
        Set(value As IExpression)
            If _Expression IsNot Nothing Then
                Throw New NotExpectedException
            End If
            If Not TypeOf value Is SydadexExpression Then
                value = New SydadexExpression(value)
            End If
            _Expression = DirectCast(value, SydadexExpression)
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until an expression has been assigned.
    ''' </summary>
    Public ReadOnly Property Expression As SydadexExpression
        Get
            Return _Expression
        End Get
    End Property

    Public Property IsEnabled As Boolean = True Implements IFinalFilter.IsEnabled

    Public Sub New()

    End Sub

    Public Sub New(exp As IExpression)
        If Not TypeOf exp Is SydadexExpression Then
            exp = New SydadexExpression(exp)
        End If
        ' Goes through the interface setter, so the single-assignment rule also covers instances
        ' built with this constructor.
        IFinalFilter_Expression = exp
    End Sub
End Class
