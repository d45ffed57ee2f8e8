' Lists EC2 security groups as a view. FillRows materializes the described groups with ToList and
' passes them to AddRows with no extra columns.
Imports Amazon.EC2.Model
Imports Sydadex.Sql

<Name("Aws$ec2_security_groups")>
Public Class EC2SecurityGroupsSydadexView : Inherits AwsSydadexView(Of SecurityGroup) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.ec2_security_groups"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim groups = client.EC2.DescribeSecurityGroups.ToList
        AddRows(groups)
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' Column names are taken from ScalarProperties rather than listed by hand.
            Return ScalarProperties.Select(Function(p) p.Name)
        End Get
    End Property
End Class
