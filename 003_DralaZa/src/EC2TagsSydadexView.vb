' Lists EC2 tag descriptions as a view by passing the DescribeTags result to AddRows.
' PropertyNames is not overridden here, so the inherited definition decides the columns.
Imports Amazon.EC2.Model
Imports Sydadex.Sql

<Name("Aws$ec2_tags")>
Public Class EC2TagsSydadexView : Inherits AwsSydadexView(Of TagDescription) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.ec2_tags"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim result = client.EC2.DescribeTags
        AddRows(result)
    End Sub
End Class
