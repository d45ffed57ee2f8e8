' Lists EC2 instance types as a view. By default the list is narrowed to the types that current
' instances run. Memory size, sustained clock speed and network performance are lifted out of
' nested info objects into their own columns.
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports Sydadex.Sql

<Name("Aws$ec2_instances_types")>
Public Class EC2InstanceTypesSydadexView : Inherits AwsSydadexView(Of InstanceTypeInfo) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.ec2_instances_types"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Defaults to True, so the narrowing applies unless a caller sets this to False before
    ''' FillRows.
    ''' </summary>
    Property OnlyUsed As Boolean = True

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim cli As EC2Client = client.EC2
        Dim itis = cli.DescribeInstanceTypes

        If OnlyUsed Then
            ' For instances of t3.micro, t3.micro and m5.large, Distinct leaves t3.micro and
            ' m5.large. Only the described types that pass IsIn against that set are kept.
            Dim it = cli.DescribeInstances.Select(Function(i) i.InstanceType).Distinct.ToArray
            itis = itis.Where(Function(t) t.InstanceType.IsIn(it)).ToList
        End If

        For Each iti In itis
            ' ?. gives Nothing when a nested info object is absent, so the column is still added,
            ' with a Nothing value.
            Dim sizeInMiBKey = KeyValue("SizeInMiB", iti.MemoryInfo?.SizeInMiB)
            Dim sustainedGhzkey = KeyValue("SustainedClockSpeedInGhz", iti.ProcessorInfo?.SustainedClockSpeedInGhz)
            Dim networkPerfKey = KeyValue("NetworkPerformance", iti.NetworkInfo?.NetworkPerformance)
            AddRow(iti, {sizeInMiBKey, sustainedGhzkey, networkPerfKey})
        Next
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(InstanceTypeInfo.InstanceType),
NameOf(InstanceTypeInfo.AutoRecoverySupported),
NameOf(InstanceTypeInfo.CurrentGeneration),
NameOf(InstanceTypeInfo.DedicatedHostsSupported),
NameOf(InstanceTypeInfo.FreeTierEligible),
NameOf(InstanceTypeInfo.InstanceStorageSupported)}
        End Get
    End Property
End Class
