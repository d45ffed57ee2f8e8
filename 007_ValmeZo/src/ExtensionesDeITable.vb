' Extension helpers on ITable that pick join columns, search the catalog's join graph, and compare
' or label tables. Path and tree queries start from Catalog.JoinsFrom and follow each join's
' Table2, so their results depend on how that catalog links tables. The equivalence checks come
' down to name comparisons. The labelling helpers all build on NombreEfectivo.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeITable

  <Extension>
  Public Function DefaultColumnsUsingForJoinWith(tabla1 As ITable, tabla2 As ITable) As IEnumerable(Of String)
    Dim returnList As New List(Of String)
    If tabla2.PkColumns.IsNullOrEmpty Then
      For Each colName In tabla2.ColumnNames
        If Not tabla1.ColumnNames.Contains(colName) Then Exit For
        returnList.Add(colName)
      Next
    Else
      For Each pk In tabla2.PkColumns
        If tabla1.ColumnNames.Contains(pk) Then returnList.Add(pk)
      Next
    End If
    Return returnList
  End Function

  <Extension>
  Public Function JoinsWithPathTo(table As ITable, tableToFind As ITable) As IEnumerable(Of IJoin)
    Return table.Catalog.JoinsFrom(table).Where(Function(join) join.Table2 Is tableToFind OrElse join.Table2.JoinsWithPathTo(tableToFind).FirstOrDefault IsNot Nothing)
  End Function

  <Extension>
  Public Function ExistsPathTo(table As ITable, tableToFind As ITable) As Boolean
    Return table Is tableToFind OrElse table.JoinsWithPathTo(tableToFind).FirstOrDefault IsNot Nothing
  End Function

  <Extension>
  Public Function JoinsTree(table As ITable) As IEnumerable(Of IJoin)
    Return JoinsTree(table, New List(Of IJoin))
  End Function

  ''' <summary>
  ''' Depth-first walk. The shared list both collects the result and marks visited joins, so a join
  ''' already added is not followed again and cycles terminate.
  ''' </summary>
  Private Function JoinsTree(table As ITable, returnList As List(Of IJoin)) As List(Of IJoin)
    For Each join As IJoin In table.Catalog.JoinsFrom(table)
      If Not returnList.Contains(join) Then
        returnList.Add(join)
        JoinsTree(join.Table2, returnList)
      End If
    Next
    Return returnList
  End Function

  <Extension>
  Public Function EsCampoEquivalente(campo1 As ITableColumn, campo2 As ITableColumn)
    ' Column names compare case-insensitively through invariant upper case, and then their tables
    ' are compared by name.
    Return campo2.Name.ToUpperInvariant.Equals(campo1.Name.ToUpperInvariant) AndAlso EsTablaEquivalente(campo2.Table, campo1.Table)
  End Function


  <Extension>
  Public Function EsTablaEquivalente(tabla1 As ITable, tabla2 As ITable)
    Return tabla1.TableName.IsTableNameEquivalent(tabla2.TableName)
  End Function

  <Extension>
  Public Function EsTablaEquivalenteConMismoAlias(tabla1 As ITable, tabla2 As ITable)
    Return tabla1.EsTablaEquivalente(tabla2) AndAlso tabla1.TableAlias.EsEquivalente(tabla2.TableAlias)
  End Function

  <Extension>
  Public Function NombreEfectivo(ByVal tabla As ITable) As String
    Dim returnValue As String
    ' A table built from a subquery is named by a fixed literal instead of TableName.
    If tabla.Subquery IsNot Nothing Then
      returnValue = Language.Literals.SubqueryBetweenParentheses
    Else
      returnValue = tabla.TableName
    End If
    Return returnValue
  End Function


  <Extension>
  Public Function IsUsingAlias(ByVal tabla As ITable) As Boolean
    ' Only the last dot-separated part of the name is compared, with quotes respected. So
    ' "dbo.Clientes" with alias "Clientes" counts as not using an alias.
    Return Not tabla.NombreEfectivo.SplitConsiderandoComillas(".").Last.EsEquivalente(tabla.TableAlias)
  End Function

  <Extension>
  Public Function AliasWithFullName(ByVal tabla As ITable) As String
    ' Here the whole name is compared exactly. So "dbo.Clientes" aliased "Clientes" yields
    ' "Clientes (dbo.Clientes)".
    Return If(tabla.NombreEfectivo.Equals(tabla.TableAlias), tabla.TableAlias, $"{tabla.TableAlias} ({tabla.NombreEfectivo})")
  End Function


  <Extension>
  Public Function FullNameWithAlias(ByVal tabla As ITable) As String
    Return If(tabla.NombreEfectivo.Equals(tabla.TableAlias), tabla.TableAlias, $"{tabla.NombreEfectivo} ({tabla.TableAlias})")
  End Function


End Module
