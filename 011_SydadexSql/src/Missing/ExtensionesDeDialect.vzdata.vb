Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeDialect

    ''' <summary>The dialect keeps extended properties on its objects (CREATE EXTENDED PROPERTY): SQL Server.</summary>
    <Extension> Public Function HasExtendedProperties(dialect As SqlDialect?) As Boolean
        Return dialect = SqlDialect.SQLServer
    End Function

End Module
