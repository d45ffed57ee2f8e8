' Describes a SQL routine by its name, parameters, return type and kind. UpdateRoutine fills these
' from a RoutineInfo, and Declaration renders them as a header string; IsFunction decides whether
' that string gets a RETURNS clause.
Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql
Imports Sydadex.Sql.TSql
''' <summary>
''' Rutina de sql
''' </summary>
<SDL("ROUTINE", SerializationModes.Raw)>
Public Class Routine

    ''' <summary>
    ''' Nombre de la rutina. Esquema + identificador
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Expresión que genera la rutina.
    ''' </summary>
    Public Property RenreVoRoutine As IExpression

    Public Property Parameters As IEnumerable(Of RoutineParameter)

    Public Property ReturnType As String

    Public Property Type As RoutineTypes

    <NoSerialize>
    Public ReadOnly Property Declaration As String
        Get

            Dim param = EmptyIfNull(Parameters)

            Dim params = param.Select(Function(p) p.Definition)
            Dim paramsRepr = String.Join(", ", params)

            ' Example: Type Function, Name "dbo.f", parameters "@a int" and "@b varchar(10)",
            ' ReturnType "int" gives "FUNCTION dbo.f(@a int, @b varchar(10)) RETURNS int". A
            ' procedure gets no RETURNS part.
            Dim result = $"{Type.ToString.ToUpper} {Name}({paramsRepr})"
            If IsFunction Then
                result = $"{result} RETURNS {ReturnType}"
            End If
            Return result

        End Get
    End Property

    <NoSerialize>
    Public ReadOnly Property IsFunction As Boolean
        Get
            Return Type = RoutineTypes.Function
        End Get
    End Property

    Sub New()

    End Sub

    Sub New(r As RoutineInfo)

        UpdateRoutine(r)

    End Sub

    ''' <summary>
    ''' Overwrites the name, parameters, return type and type. RenreVoRoutine is left unchanged.
    ''' </summary>
    Public Sub UpdateRoutine(r As RoutineInfo)

        Name = r.Identifier.FullName
        ' ToList materializes the parameters once, so later reads of Declaration do not re-run the
        ' projection over r.Parameters.
        Parameters = r.Parameters.Select(Function(p) New RoutineParameter(p)).ToList
        ' With no return parameter, ReturnType becomes Nothing, as happens for procedures.
        ReturnType = r.ReturnParameter?.DataTypeWithLenght
        If Not r.IsFunction Then
            Type = RoutineTypes.Procedure
        Else
            Type = RoutineTypes.Function
        End If
    End Sub

    Public Overrides Function ToString() As String

        ' The base ToString supplies the full type name, giving for example "<namespace>.Routine
        ' dbo.f".
        Return MyBase.ToString() & " " & Name

    End Function

End Class
