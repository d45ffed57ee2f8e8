' Describes a stored procedure or function and its parameters. It produces the routine's bracketed
' name, a one-line signature and the matching drop statement.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Class RoutineInfo
  Inherits ItemInfo

  Public Property DatabaseName As String
  Public Property SchemaName As String
  Public Property RoutineName As String
  Public Property RoutineType As String

  <JsonIgnore>
  Public Property RoutineDefinition As String

  Public Property Parameters As List(Of RoutineParameterInfo)

  Public Property ReturnParameter As RoutineParameterInfo

  Public Sub New(row As DataRow, parameters As IEnumerable(Of RoutineParameterInfo))
    MyBase.New(row)
    ' Keeps only this routine's parameters. The OUT-mode one becomes the return value, and more
    ' than one makes SingleOrDefault throw. The rest are ordered by position.
    Dim all = parameters.Where(Function(p) p.SchemaName = SchemaName And p.RoutineName = RoutineName).ToList
    Me.Parameters = all.Where(Function(p) Not p.IsFunctionReturnValue).OrderBy(Function(p) p.Position).ToList
    Me.ReturnParameter = all.Where(Function(p) p.IsFunctionReturnValue).SingleOrDefault
  End Sub

  Public Function Identifier() As IIdentifier
    Return $"[{SchemaName}].[{RoutineName}]".ToIdentifier
  End Function

  Public Function IsFunction() As Boolean
    Return RoutineType = "FUNCTION"
  End Function

  Public Function IsSystemRoutine() As Boolean
    ' A dbo routine whose name starts with one of the listed prefixes counts as a system routine.
    Return SchemaName = "dbo" AndAlso RoutineName.StartsWith({"sp_", "fn"})
  End Function

  Public ReadOnly Property FullName As String
    Get
      Dim ffqn = Identifier()
      Return ffqn.FullName
    End Get
  End Property

  Public ReadOnly Property Declaration As String
    Get
      ' For example, a procedure with @id and @name yields "PROCEDURE <full name>(@id <type>,
      ' @name <type>)". A RETURNS clause follows only for functions that have a return parameter.
      Dim params As String = String.Join(", ", Parameters.Select(Function(p) $"{p.ParameterName} {p.DataTypeWithLenght}"))
      Dim result = $"{RoutineType} {FullName}({params})"
      If IsFunction() And ReturnParameter IsNot Nothing Then
        result = $"{result} RETURNS {ReturnParameter.DataTypeWithLenght}"
      End If
      Return result
    End Get
  End Property

  Public Function DropSql() As String
    ' The routine type decides which drop statement is built.
    If IsFunction() Then
      Return DropFunctionSql(FullName.ToIdentifier)
    Else
      Return DropProcedureSql(FullName.ToIdentifier)
    End If
  End Function

End Class
