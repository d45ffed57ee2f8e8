' Describes one join from a table to its parent, either built empty or copied from a parsed SQL
' join, keeping the parent alias, the join columns and whether the link may be null.
Imports System.Collections.Generic
Imports Sydadex.Sql

<SDL("JOIN MODEL", SerializationModes.JsonMode)>
Public Class JoinModel: Implements IJoinModel

    Public Property UsingColumnsTable As IEnumerable(Of String)
    Public Property ParentName As String Implements IJoinModel.ParentName
    Public Property IsNullable As Boolean Implements IJoinModel.IsNullable

    Public Sub New()

    End Sub

    Public Sub New(join As Sql.IJoin)
        ParentName = join.TableAlias2
        UsingColumnsTable = join.UsingColumnsTable1
        ' True only for a left join; every other JoinType gives False.
        IsNullable =join.JoinType = Sydadex.Sql.JoinType.left
    End Sub

End Class
