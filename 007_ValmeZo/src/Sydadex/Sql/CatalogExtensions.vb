' Helpers used across the SQL model: they compare columns and tables by name, format table names
' together with their alias for display, and load a SydadexServer description from a server's info
' endpoint. Column equivalence builds on table equivalence, and the alias and display helpers all
' go through NombreEfectivo, so a subquery is shown by a fixed literal instead of a table name.
' Loaded servers are kept in a ConcurrentDictionary keyed by the normalized info URL; it is shared
' by all callers and lives for the whole process.
Imports ValmeZo
Imports System.Collections.Concurrent

Namespace Global.Sydadex.Sql
    Public Module CatalogExtensions
        Private ReadOnly CronoServers As New ConcurrentDictionary(Of String, SydadexServer)

        ''' <summary>
        ''' Column names are compared with invariant upper-casing, so Total and TOTAL match, but
        ''' only when their tables are also equivalent.
        ''' </summary>
        Public Function EsCampoEquivalente(campo1 As ITableColumn, campo2 As ITableColumn)
            Return campo2.Name.ToUpperInvariant.Equals(campo1.Name.ToUpperInvariant) AndAlso EsTablaEquivalente(campo2.Table, campo1.Table)
        End Function

        Public Function EsTablaEquivalente(tabla1 As ITable, tabla2 As ITable)
            Return Common.ExtensionesDeString.IsTableNameEquivalent(tabla1.TableName, tabla2.TableName)
        End Function

        Public Function EsTablaEquivalenteConMismoAlias(tabla1 As ITable, tabla2 As ITable)
            Return EsTablaEquivalente(tabla1, tabla2) AndAlso tabla1.TableAlias.EsEquivalente(tabla2.TableAlias)
        End Function

        ''' <summary>
        ''' A subquery has no real table name, so the placeholder literal stands in for it in every
        ''' helper below.
        ''' </summary>
        Public Function NombreEfectivo(tabla As ITable) As String
            If tabla.Subquery IsNot Nothing Then
                Return Global.ValmeZo.Language.Literals.SubqueryBetweenParentheses
            Else
                Return tabla.TableName
            End If
        End Function

        ''' <summary>
        ''' Only the last dot-separated part of the name is compared, with quotes respected while
        ''' splitting. For dbo.Sales, an alias of Sales is not an alias, while s is.
        ''' </summary>
        Public Function IsUsingAlias(tabla As ITable) As Boolean
            Return Not NombreEfectivo(tabla).SplitConsiderandoComillas(".").Last.EsEquivalente(tabla.TableAlias)
        End Function

        ''' <summary>
        ''' The equality check is exact and case-sensitive. For name dbo.Sales with alias s the
        ''' result is "s (dbo.Sales)"; when alias and name are identical, only the alias is
        ''' returned.
        ''' </summary>
        Public Function AliasWithFullName(tabla As ITable) As String
            If NombreEfectivo(tabla).Equals(tabla.TableAlias) Then
                Return tabla.TableAlias
            Else
                Return $"{tabla.TableAlias} ({NombreEfectivo(tabla)})"
            End If
        End Function

        ''' <summary>
        ''' This is the mirror of AliasWithFullName: dbo.Sales with alias s gives "dbo.Sales (s)".
        ''' </summary>
        Public Function FullNameWithAlias(tabla As ITable) As String
            If NombreEfectivo(tabla).Equals(tabla.TableAlias) Then
                Return tabla.TableAlias
            Else
                Return $"{NombreEfectivo(tabla)} ({tabla.TableAlias})"
            End If
        End Function

        Public Function CronoServerDeUri(uri As Uri) As SydadexServer
            Return CronoServerDeUri(uri, False)
        End Function

        Public Function CronoServerDeUri(uri As Uri, forceUpdate As Boolean) As SydadexServer
            If uri Is Nothing Then Throw New CronoException(Global.ValmeZo.Language.Literals.ServerUrlNotSpecified)

            Dim path As String = uri.ToString
            path = If(path.EndsWith("/info"), path.Substring(0, path.Length - "/info".Length), path)
            path = path.TrimEnd("/"c) & "/info"
            ' forceUpdate skips the cache and always refetches from the server.
            If Not forceUpdate AndAlso CronoServers.ContainsKey(path) Then Return CronoServers(path)

            Dim oServer As SydadexServer = path.ToUri.CronoDeserialize(Of SydadexServer)
            ' A failed fetch that returns Nothing is not cached, so the next call tries again. A
            ' forced refetch that fails leaves the previous cached entry in place while still
            ' returning Nothing.
            If oServer IsNot Nothing Then CronoServers(path) = oServer
            Return oServer

        End Function

    End Module

End Namespace
