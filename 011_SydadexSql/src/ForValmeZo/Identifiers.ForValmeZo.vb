Imports System.Runtime.CompilerServices

''' <summary>Names of a table's keys and indexes as ValmeZo reads them off any identifier (TableName's rules).</summary>
Public Module ExtensionesDeIIdentifier

    Private Function Unbracketed(id As IIdentifier) As String
        Return id?.FullName?.Replace("[", String.Empty).Replace("]", String.Empty)
    End Function

    ''' <summary>The name of the table's primary key: "PRIMARY KEY dbo.Items".</summary>
    <Extension> Public Function TablePrimaryKeyName(id As IIdentifier) As String
        Return $"{UniqueType.PrimaryKey.DescriptionAttribute} {Unbracketed(id)}"
    End Function

    ''' <summary>The name of the table's business key (its unique constraint): "UNIQUE dbo.Items".</summary>
    <Extension> Public Function TableBusinessKeyName(id As IIdentifier) As String
        Return $"{UniqueType.Unique.DescriptionAttribute} {Unbracketed(id)}"
    End Function

    ''' <summary>The name of the index of one column of the table: "INDEX dbo.Items(Name)".</summary>
    <Extension> Public Function DefaultIndexName(id As IIdentifier, column As String) As String
        Return ConstraintType.Index.DescriptionAttribute() & " " & $"{Unbracketed(id)}({column})"
    End Function

End Module

' In the module of String.EsEquivalente: a name standing in two modules is ambiguous when called unqualified.
Partial Public Module ExtensionesDeString

    ''' <summary>Whether both name the same object (brackets and case aside).</summary>
    <Extension> Public Function EsEquivalente(id As IIdentifier, other As IIdentifier) As Boolean
        If id Is Nothing OrElse other Is Nothing Then Return id Is other
        Return id.FullName.EsEquivalente(other.FullName)
    End Function
End Module

Public Module ExtensionesDeIIdentifierParts

    ''' <summary>The parts of the name, without brackets: "[dbo].[Items]" gives dbo, Items.</summary>
    <Extension> Public Function Parts(id As IIdentifier) As IEnumerable(Of String)
        If id?.FullName Is Nothing Then Return New String() {}
        Return id.FullName.DividePorPuntosConsiderandoCorchetes.Select(Function(p) p.SinCorchetes).ToList
    End Function

End Module
