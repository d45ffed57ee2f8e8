' Lists EC2 instances as a view, one row per instance. Besides the fixed instance properties, four
' values held in nested objects are added as flat columns: core count, threads per core, instance
' profile id and state name.
Imports Amazon.EC2.Model
Imports Sydadex.Sql

<Name("Aws$ec2_instances")>
Public Class EC2InstancesSydadexView : Inherits AwsSydadexView(Of Instance) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.ec2_instances"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        For Each inst In client.EC2.DescribeInstances
            ' Each nested lookup uses ?., so a missing CpuOptions, IamInstanceProfile, State or
            ' Name puts Nothing in that column instead of throwing.
            Dim coreCountKey = KeyValue("CoreCount", inst.CpuOptions?.CoreCount)
            Dim threadPerCoreKey = KeyValue("ThreadsPerCore", inst.CpuOptions?.ThreadsPerCore)
            Dim iamInstanceProfile = KeyValue("IamInstanceProfileId", inst.IamInstanceProfile?.Id)
            Dim stateNameKey = KeyValue("StateName", inst.State?.Name?.Value)
            AddRow(inst, {coreCountKey, threadPerCoreKey, iamInstanceProfile, stateNameKey})
        Next
    End Sub
    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(Instance.InstanceId),
NameOf(Instance.Architecture),
NameOf(Instance.VpcId),
NameOf(Instance.CurrentInstanceBootMode),
NameOf(Instance.ImageId),
NameOf(Instance.InstanceType),
NameOf(Instance.LaunchTime),
NameOf(Instance.PublicDnsName),
NameOf(Instance.PublicIpAddress),
NameOf(Instance.RootDeviceType),
NameOf(Instance.SubnetId)}
        End Get
    End Property
End Class
