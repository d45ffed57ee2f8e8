' Exposes Elastic Beanstalk applications as a view. FillRows passes the described applications
' straight to AddRows with no extra columns, and PropertyNames names the application fields shown.
Imports Amazon.ElasticBeanstalk
Imports Amazon.ElasticBeanstalk.Model
Imports Sydadex.Sql

<Name("Aws$elastic_beanstalk_applications")>
Public Class AwsElasticBeanstalkApplicationsSydadexView : Inherits AwsSydadexView(Of ApplicationDescription) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.elastic_beanstalk_applications"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim apps = client.ElasticBeanstalk.DescribeApplications
        AddRows(apps)
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' NameOf turns a renamed or removed SDK property into a compile error instead of a
            ' silently missing column.
            Return {NameOf(ApplicationDescription.ApplicationName),
NameOf(ApplicationDescription.Description),
NameOf(ApplicationDescription.ApplicationArn),
NameOf(ApplicationDescription.DateCreated),
NameOf(ApplicationDescription.DateUpdated)}
        End Get
    End Property
End Class
