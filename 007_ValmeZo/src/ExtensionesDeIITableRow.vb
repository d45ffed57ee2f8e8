' Works out the table identifier for a row object from its type and hands SQL generation for
' insert, merge, select and delete to builders constructed from that row. It also uses reflection
' to find the row's primary-key properties.
Imports Sydadex.Sql
Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' Extension methods to other Type instances
''' </summary>
Public Module ExtensionesDeIITableRow

    <Extension()>
    Public Function GetTableIdentifier(ByVal row As ITableRow) As IIdentifier
        ' A Description attribute on the row type takes priority over the type name as the table
        ' name.
        If row.GetType.HasAttribute(Of DescriptionAttribute) Then
            Return row.GetType.GetDescription.ToIdentifier
        Else
            ' Otherwise the last dot-separated segment of the type name becomes the identifier.
            Return row.GetType.Name.Split(".").Last.ToIdentifier
        End If
    End Function

    <Extension()>
    Public Function InsertRenreVo(ByVal row As ITableRow) As String
        Return New InsertBuilder(row).RenreVo
    End Function

    <Extension()>
    Public Function MergeRenreVo(ByVal row As ITableRow) As String
        Return New MergeBuilder(row).RenreVo
    End Function

    <Extension()>
    Public Function SelectRenreVo(ByVal row As ITableRow) As String
        Return New SelectBuilder(row).RenreVo
    End Function

    <Extension()>
    Public Function DeleteRenreVo(ByVal row As ITableRow) As String
        Return New DeleteBuilder(row).RenreVo
    End Function

    <Extension()>
    Public Function PkProperties(ByVal row As ITableRow) As IEnumerable(Of PropertyInfo)
        Dim properties = row.GetType.GetAllProperties
        ' Filtering is deferred and runs each time the result is enumerated.
        Return properties.Where(Function(prop) prop.HasAttribute(Of PrimaryKeyAttribute))
    End Function

End Module
