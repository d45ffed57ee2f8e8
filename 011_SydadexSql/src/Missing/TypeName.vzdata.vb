Imports System.Runtime.CompilerServices

Partial Public Class TypeName

    ''' <summary>
    ''' The name, in the dialect's spelling, of the shared type that holds values of the .NET type (Nothing when none
    ''' does). Where several do, the widest is taken: datetime for Date, nvarchar for String, varbinary for Byte(),
    ''' decimal for Decimal.
    ''' </summary>
    Public Shared Function NameOfNetType(netType As Type, dialect As SqlDialect) As String
        If netType Is Nothing Then Return Nothing
        netType = If(Nullable.GetUnderlyingType(netType), netType)
        Dim widest = {"datetime", "nvarchar", "varbinary", "decimal"}
        Dim tipo = Tipos.Where(Function(t) t.NetType Is netType).OrderBy(Function(t) If(widest.Contains(t.Name), 0, 1)).FirstOrDefault
        If tipo Is Nothing Then Return Nothing
        Return If(dialect = SqlDialect.Postgres, tipo.Postgres, tipo.Name)
    End Function

End Class

Partial Public Module ExtensionesDeType

    ''' <summary>The dialect's type name for values of the .NET type (TypeName.NameOfNetType).</summary>
    <Extension> Public Function DialectTypeName(netType As Type, dialect As SqlDialect) As String
        Return TypeName.NameOfNetType(netType, dialect)
    End Function

End Module
