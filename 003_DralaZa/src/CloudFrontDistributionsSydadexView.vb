' Exposes CloudFront distribution summaries as a view. FillRows hands the listed distributions to
' AddRows unchanged, and PropertyNames picks the summary fields that become columns, including the
' enabled flag and ARN.
Imports Amazon.CloudFront.Model
Imports Sydadex.Sql

<Name("Aws$cloudfront_distributions")>
Public Class CloudFrontDistributionsSydadexView : Inherits AwsSydadexView(Of DistributionSummary) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.cloudfront_distributions"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        ' One ListDistributions call per fill, with no filtering by status.
        Dim dists = client.CloudFront.ListDistributions
        AddRows(dists)
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(DistributionSummary.Id),
NameOf(DistributionSummary.Comment),
NameOf(DistributionSummary.DomainName),
NameOf(DistributionSummary.Status),
NameOf(DistributionSummary.Enabled),
NameOf(DistributionSummary.ARN)}
        End Get
    End Property
End Class
