' Describes the properties of each connection type by giving the shared TypePropertiesCronoView
' base three things: the name of the column that holds the type, the list of connection types, and
' the description document to read.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<Name("crono$connection_type_properties")>
Public Class ConnectionTypePropertiesCronoView
    Inherits TypePropertiesCronoView

    Public Const ViewName As String = "crono.connection_type_properties"
    Public Const ConnectionTypeColumnName As String = "connection_type"
    Public Const PositionColumnName As String = "position"
    Public Const PropertyNameColumnName As String = "property_name"
    Public Const CodeNameColumnName As String = "code_name"
    Public Const PropertyTypeColumnName As String = "property_type"
    Public Const EnumValuesColumnName As String = "enum_values"
    Public Const IsRequiredColumnName As String = "is_required"
    Public Const DefaultValueColumnName As String = "default_value"
    Public Const IsEncryptedColumnName As String = "is_encrypted"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Protected Overrides ReadOnly Property TypeColumnName As String = ConnectionTypeColumnName

    ''' <summary>
    ''' Reuses ConnectionTypesCronoView.ConnectionTypes, so this view covers exactly the types
    ''' listed by that view.
    ''' </summary>
    Protected Overrides Function Types() As IEnumerable(Of JsonDerivedTypeAttribute)
        Return ConnectionTypesCronoView.ConnectionTypes
    End Function

    ''' <summary>
    ''' The same document supplies the per-type descriptions in ConnectionTypesCronoView, where it
    ''' is keyed by the type discriminator text.
    ''' </summary>
    Protected Overrides Function Docs() As DescriptionDocument
        Return CommonResources.ConnectionTypePropertiesDocs
    End Function

End Class
