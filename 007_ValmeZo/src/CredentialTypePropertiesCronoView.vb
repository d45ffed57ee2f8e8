' Describes the properties of each credential type by giving the shared TypePropertiesCronoView
' base the credential column name, the credential types from CredentialTypesCronoView and the
' credential type properties document.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<Name("crono$credential_type_properties")>
Public Class CredentialTypePropertiesCronoView
    Inherits TypePropertiesCronoView

    Public Const ViewName As String = "crono.credential_type_properties"
    Public Const CredentialTypeColumnName As String = "credential_type"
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

    Protected Overrides ReadOnly Property TypeColumnName As String = CredentialTypeColumnName

    ''' <summary>
    ''' Sharing CredentialTypesCronoView.CredentialTypes keeps the types described here identical to
    ''' those listed there.
    ''' </summary>
    Protected Overrides Function Types() As IEnumerable(Of JsonDerivedTypeAttribute)
        Return CredentialTypesCronoView.CredentialTypes
    End Function

    ''' <summary>
    ''' The same document supplies the per-type descriptions in CredentialTypesCronoView.
    ''' </summary>
    Protected Overrides Function Docs() As DescriptionDocument
        Return CommonResources.CredentialTypePropertiesDocs
    End Function

End Class
