' Lists one row per credential type with its type discriminator, CLR type name and description.
' The types are those derived from IVendorCredentials, and descriptions are looked up in the
' credential type properties document by discriminator text.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<Name("crono$credential_types")>
Public Class CredentialTypesCronoView
    Inherits DataTableCronoView
    Implements MetadataCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.credential_types"
    Public Const CredentialTypeColumnName As String = "credential_type"
    Public Const CodeNameColumnName As String = "code_name"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable()
            table.AddColumn(Of String)(CredentialTypeColumnName)
            table.AddColumn(Of String)(CodeNameColumnName)
            table.AddColumn(Of String)(DescriptionColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table() As DataTable
        Dim result = EmptyTable

        Dim doc = CommonResources.CredentialTypePropertiesDocs

        For Each ct In CredentialTypes()
            ' The discriminator string serves as the first column and as the document key; a
            ' missing section leaves the description Nothing.
            Dim credentialTypeName = ct.TypeDiscriminator.ToString
            result.Rows.Add(credentialTypeName, ct.DerivedType.Name, doc.Section(credentialTypeName)?.Description)
        Next

        Return result
    End Function

    Public Shared Function CredentialTypes() As IEnumerable(Of JsonDerivedTypeAttribute)
        ' This same list also feeds CredentialTypePropertiesCronoView, so both views describe the
        ' same set of types.
        Return TypePropertiesCronoView.DerivedTypes(GetType(IVendorCredentials))
    End Function
End Class
