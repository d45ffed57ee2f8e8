' Lists EC2 VPCs as a view, passing every described VPC to AddRows with no extra columns.
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports Sydadex.Sql

<Name("Aws$ec2_vpcs")>
Public Class EC2VpcsSydadexView : Inherits AwsSydadexView(Of Vpc) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.ec2_vpcs"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim cli As EC2Client = client.EC2
        Dim vscs = cli.DescribeVpcs
        AddRows(vscs)
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' Column names are taken from ScalarProperties rather than listed by hand.
            Return ScalarProperties.Select(Function(p) p.Name)
        End Get
    End Property
End Class
