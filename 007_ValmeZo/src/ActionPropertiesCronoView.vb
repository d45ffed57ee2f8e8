' Builds a metadata table that lists, for each action type, every writable serializable property.
' Each row holds the property's snake_case name, its type's readable name, its second alternative
' name and a description from the action-properties documentation. EmptyTable defines the five
' string columns, and Table fills a fresh copy from ActionsCronoView.ActionTypes.
Imports System.Reflection
Imports System.Text.Json
Imports Sydadex.Sql

''' <summary>
''' Crono$action_properties
''' </summary>
<Name("Crono$action_properties")>
Public Class ActionPropertiesCronoView
    Inherits DataTableCronoView
    Implements MetadataCronoView
    Implements StableCronoView

    ''' <summary>
    ''' crono.action_properties
    ''' </summary>
    Public Const ViewName = "crono.action_properties"

    Public Const ActionNameColumnName = "action_name"

    Public Const PropertyNameColumnName = "property_name"

    Public Const PropertyTypeColumnName = "property_type"

    Public Const AlternativePropertyNameColumnName = "alternative_property_name"

    Public Const DescriptionColumnName = "description"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each read builds a new DataTable, so callers never share rows; the column order must match
    ''' the value order passed to Rows.Add in Table.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result = New DataTable()
            result.AddColumn(Of String)(ActionNameColumnName)
            result.AddColumn(Of String)(PropertyNameColumnName)
            result.AddColumn(Of String)(PropertyTypeColumnName)
            result.AddColumn(Of String)(AlternativePropertyNameColumnName)
            result.AddColumn(Of String)(DescriptionColumnName)
            Return result
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim result = EmptyTable
        Dim doc As DescriptionDocument = CommonResources.ActionPropertiesDocs
        For Each itemActionType In ActionsCronoView.ActionTypes()
            Dim section = doc.Section(itemActionType.SdlName())
            For Each propertyInfo In itemActionType.GetSerializableProperties()
                ' Read-only properties are left out of the listing.
                If propertyInfo.CanWrite Then
                    Dim snakePropertyName = propertyInfo.Name.ToSnakeCase()
                    ' Skip(1).FirstOrDefault gives the second alternative name, or Nothing if
                    ' there are fewer than two. The description is Nothing when the action has no
                    ' documentation section.
                    result.Rows.Add(itemActionType.SdlName().ToLower(), snakePropertyName, propertyInfo.PropertyType.HumanName, propertyInfo.AlternativeNames.Skip(1).FirstOrDefault(), section?.Item(snakePropertyName))
                End If
            Next
        Next
        Return result
    End Function

End Class
