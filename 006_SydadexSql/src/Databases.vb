<Name("crono$database_extended_properties")>
Public Class DatabaseExtendedPropertiesCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.database_extended_properties))
        End Get
    End Property

    ''' <summary>
    ''' The same embedded script is returned for every dialect.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.DatabaseExtendedProperties
    End Function

End Class

<Name(CronoViewName.Databases)>
Public Class DatabasesCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.Databases))
        End Get
    End Property

    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        ' A null context or an unset dialect falls back to SQL Server, as in AnsiColumnsCronoView.
        Dim dialect = (context?.ParseOptions?.SqlDialect).IfIsNull(SqlDialect.SQLServer).Value.Dialect
        Return dialect.DatabaseSql
    End Function

End Class
