' Lists Route 53 registered domains as a view, one row per domain summary with no extra columns.
' PropertyNames keeps only the name, expiry, auto-renew and transfer-lock fields as columns.
Imports Amazon.Route53Domains.Model
Imports Sydadex.Sql

<Name("Aws$Domains")>
Public Class DomainsSydadexView : Inherits AwsSydadexView(Of DomainSummary) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.domains"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        For Each domain In client.Route53DomainsClient.ListDomains
            AddRow(domain)
        Next
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(DomainSummary.DomainName),
NameOf(DomainSummary.Expiry),
NameOf(DomainSummary.AutoRenew),
NameOf(DomainSummary.TransferLock)}
        End Get
    End Property
End Class
