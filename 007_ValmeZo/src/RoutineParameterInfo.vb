' Describes one routine parameter and precomputes its type text, including length or precision, in
' the source's SQL dialect.
Imports Sydadex.Sql

Public Class RoutineParameterInfo
  Inherits ItemInfo

  Public Property DatabaseName As String
  Public Property SchemaName As String
  Public Property RoutineName As String
  Public Property Position As Integer
  Public Property ParameterMode As String
  Public Property ParameterName As String
  Public Property DataType As String
  Public Property MaximumLength As Integer
  Public Property NumericPrecision As Integer
  Public Property NumericScale As Integer

  Public Property DataTypeWithLenght As String

  Public Sub New(row As DataRow)
    MyBase.New(row)
    Dim dialect As SqlDialect = row.GetSqlDialect
    ' Depends on DataType, MaximumLength, NumericPrecision and NumericScale already holding values
    ' once the base constructor has run.
    Dim dt = DataType.ToDataType(dialect, MaximumLength, NumericPrecision, NumericScale)
    DataTypeWithLenght = dt.DialectFullName(dialect)
  End Sub

  Public Function IsFunctionReturnValue() As Boolean
    ' Any parameter in OUT mode counts as a return value, which RoutineInfo separates from the
    ' ordinary parameters.
    Return ParameterMode = "OUT"
  End Function


End Class
