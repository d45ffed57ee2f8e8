''' <summary>
''' Defines three table metadata views, each returning a fixed embedded SQL script with no dialect
''' branching. The extended-properties view names its columns from an enum. The two views built on
''' the information-schema base leave ColumnNames as Nothing.
''' </summary>
<Name("crono$table_extended_properties")>
Public Class TableExtendedPropertiesCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            ' Column names come straight from the enum member names, so renaming a member renames
            ' the advertised column.
            Return [Enum].GetNames(GetType(CronoViews.table_extended_properties))
        End Get
    End Property

    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.TableExtendedProperties
    End Function

End Class

<Name(CronoViewName.Tables)>
Public Class TablesCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return EmbeddedResources.Tables
    End Function

End Class

<Name(CronoViewName.TablesInfo)>
Public Class TablesInfoCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return EmbeddedResources.TablesInfo
    End Function

End Class
