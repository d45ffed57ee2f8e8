' Builds query text for one named table, in one of two forms chosen by config.IsSql. The SQL form
' is SELECT, the columns and FROM, plus a WHERE clause when a filter exists; the other form starts
' with Tipo. Both forms pass through EnUnaLinea.
Imports System.Text

Friend Class SelectTable
  Inherits ScriptNode
  Implements CustomSelect
  Private ReadOnly Name As TableName
  Private ReadOnly TableColumns As ColumnsClause
  Private ReadOnly TableFilter As TableFilter
  Private ReadOnly Tipo As String
  ''' <summary>
  ''' The SQL branch reads this settable clause, while TableColumns keeps the constructor argument
  ''' for the other branch.
  ''' </summary>
  Private _Columns As ColumnsClause
  Public Property Columns As ColumnsClause Implements CustomSelect.Columns
    Get
      Return _Columns
    End Get
    Set(value As ColumnsClause)
      _Columns = value
    End Set
  End Property

  Sub New(tipo As String, name As TableName, campos As ColumnsClause, filter As TableFilter)
    Me.Tipo = tipo
    Me.Name = name
    Me.TableColumns = campos
    ' Without columns, Columns gets a default clause, so SELECT always has a column list;
    ' TableColumns stays Nothing.
    If campos Is Nothing Then
      Me.Columns = New ColumnsClause("", Nothing, True)
    Else
      Me.Columns = campos
    End If

    Me.TableFilter = filter
  End Sub

  Public ReadOnly Property AliasName As String Implements CustomSelect.AliasName
    Get
      Return Name.Name
    End Get
  End Property

  Friend Overrides Function Code(config As Config) As SqlString
    Dim sal As New StringBuilder
    If config.IsSql Then
      sal.AppendLine($"SELECT {Columns.Code(config)} FROM {Name.Code(config)}")
      If TableFilter IsNot Nothing Then
        sal.AppendLine("WHERE " & TableFilter.Code(config))
      End If
    Else
      sal.Append($"{Tipo} {Name.Code(config)}")
      If TableColumns IsNot Nothing Then
        sal.Append(TableColumns.Code(config).ToString.Entreparentesis)
      End If
      ' The filter is appended here with no WHERE keyword.
      If TableFilter IsNot Nothing Then
        sal.Append(TableFilter.Code(config))
      End If
    End If
    Return sal.ToString.EnUnaLinea
  End Function
End Class
