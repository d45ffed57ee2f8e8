' Tracks which running copies of this program exist by keeping a shared list of process IDs and
' locations in the instances data file. Reads rebuild the list from the file, dropping entries
' whose process is gone or belongs to this process. Writes store those others plus the current
' entry. Setting the current instance's Location writes the file at once, so other copies can see
' where this one is.
Imports System.IO
Imports Sydadex.Sql

Public MustInherit Class Instances
    Implements IStatic

#Region "PublicMembers"

    Public Shared ReadOnly Current As New InstanceInfo With {.ProcessId = Process.GetCurrentProcess.Id}

    Public Shared ReadOnly Property Others As IEnumerable(Of InstanceInfo)
        Get
            ' Reading the file drops stale entries from ended processes. It also drops the entry
            ' for this process, so the copy held in Current is the only one used for it.
            Return File.TrySydadexDeserialize(Of List(Of InstanceInfo))().EmptyIfNull.Where(Function(i) i.Exists() And Not i.IsCurrent())
        End Get
    End Property

    Private Shared ReadOnly Property AllInstances() As IEnumerable(Of InstanceInfo)
        Get
            Return Others.Attach(Instances.Current)
        End Get
    End Property

    Public Shared Sub Save(instances As IEnumerable(Of InstanceInfo))

        Dim text = instances.SydadexSerialize()

        File.TryGuardarFicheroDeTexto(text)

    End Sub

    Public Shared Sub Save()

        Save(AllInstances)

    End Sub

    Public Shared Sub SaveOthers()

        Save(Others)

    End Sub

    Public Shared Function Find(location As ILocation) As InstanceInfo

        ' Returns Nothing when the location is null or empty. Entries without a Location are
        ' skipped.
        Return If(location.IsNullOrEmpty(), Nothing, AllInstances.FirstOrDefault(Function(i) i.Location IsNot Nothing AndAlso i.Location.IsSameLocation(location)))

    End Function

#End Region
#Region "PrivateMembers"

    Private Shared ReadOnly Property File() As FileInfo = Files.InstancesData

#End Region

End Class

<SDL("INSTANCE", SerializationModes.Properties)>
Public Class InstanceInfo

    Private _ProcessId As Integer

    Public Property ProcessId() As Integer
        Get
            Return Me._ProcessId
        End Get
        Set(value As Integer)
            Me._ProcessId = value
        End Set
    End Property

    Private _Location As ILocation

    Public Property Location() As ILocation
        Get
            Return _Location
        End Get
        Set(value As ILocation)
            _Location = value
            ' Only the shared Current entry saves on change. Entries read back from the file can
            ' be edited without touching disk.
            If Me Is Instances.Current Then
                Instances.Save()
            End If
        End Set
    End Property

#Region "Methods"

    Public Function IsCurrent() As Boolean

        Return Me.ProcessId = Instances.Current.ProcessId

    End Function

#End Region
#Region "Internal"

    Friend Function Exists() As Boolean

        Try

            Dim proc = Process.GetProcessById(Me.ProcessId)

            ' A dead PID makes GetProcessById throw, which gives False. The name check rejects a
            ' PID that was reused by a different program.
            Return proc IsNot Nothing AndAlso proc.ProcessName.EsIgualA(EntryAssembly.AssemblyName)

        Catch ex As Exception

            Return False

        End Try

    End Function

#End Region

End Class
