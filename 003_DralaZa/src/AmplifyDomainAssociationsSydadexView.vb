' Builds a view of Amplify domain associations by walking every app and then each app's domain
' associations, so each row carries the AppId of the app it came from. FillRows supplies the rows,
' and PropertyNames picks which association properties become columns. ListDomainAssociations is
' called once per app.
Imports Amazon.Amplify
Imports Amazon.Amplify.Model
Imports Sydadex.Sql

<Name("Aws$amplify_domain_associations")>
Public Class AmplifyDomainAssociationsSydadexView : Inherits AwsSydadexView(Of DomainAssociation) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.amplify_domain_associations"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim cli As AmplifyClient = client.Amplify
        For Each app In cli.ListApps
            ' The AppId pair is built once per app and reused for every association of that app.
            Dim appKeyVal = KeyValue("AppId", app.AppId)
            For Each domainAsso In cli.ListDomainAssociations(app.AppId)
                AddRow(domainAsso, {appKeyVal})
            Next
        Next
    End Sub
    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(DomainAssociation.DomainName),
NameOf(DomainAssociation.DomainStatus),
NameOf(DomainAssociation.CertificateVerificationDNSRecord),
NameOf(DomainAssociation.DomainAssociationArn),
NameOf(DomainAssociation.EnableAutoSubDomain),
NameOf(DomainAssociation.StatusReason),
NameOf(DomainAssociation.UpdateStatus)}
        End Get
    End Property
End Class
