' Loads and stores the list of registered jobs, each a name and a file location, as JSON in the
' jobs configuration file. The RegisteredJobs getter first runs a one-time migration from an older
' configuration file. Migration reads the old data and writes it through the setter, which creates
' the new file. File locations are kept as text: a local file as its full path, and any other
' location as its Localizator.
Imports Sydadex.Sql

Public MustInherit Class JobsConfiguration


    Public Shared Property RegisteredJobs() As IEnumerable(Of IRegisteredJob)
        Get
            MigrateJobsConfig()
            ' A missing file gives an empty list, not Nothing.
            If Not Files.JobsConfiguration.Exists Then Return New List(Of IRegisteredJob)
            Dim jobs As New List(Of IRegisteredJob)
            For Each job In Files.JobsConfiguration.JsonDeserialize(Of JobsConfigJson).RegisteredJobs.EmptyIfNull
                jobs.Add(New RegisteredJob With {
                    .Name = job.Name,
                    .File = TextAsFile(job.File)
                })
            Next
            Return jobs
        End Get
        Set(value As IEnumerable(Of IRegisteredJob))
            Dim header As New JobsConfigJson
            For Each job In value.EmptyIfNull
                header.RegisteredJobs.Add(New RegisteredJobJson With {
                    .Name = job.Name,
                    .File = FileAsText(job.File)
                })
            Next
            Files.JobsConfiguration.WriteTextWithoutBOM(header.JsonSerialize)
            ' Refresh updates the cached Exists flag. The getter and the migration check that flag
            ' to decide whether the file is there.
            Files.JobsConfiguration.Refresh()
        End Set
    End Property

    Private Shared Function FileAsText(file As FileLocation) As String

        Return If(file Is Nothing,
               Nothing,
        If(TypeOf file Is FileInfoLocation,
           DirectCast(file, FileInfoLocation).File.FullNiceName(),
           file.Localizator))

    End Function

    Private Shared Function TextAsFile(text As String) As FileLocation
        If text.IsNullOrEmpty Then Return Nothing
        Dim genericLocation As New GenericPathString(text)
        ' Text without a protocol is treated as a local path. For example, a plain drive path
        ' becomes a FileInfo location, while text with a protocol is converted through
        ' GenericPathString.
        If genericLocation.Protocol Is Nothing Then
            Return text.ToFileInfo.ToFileLocation()
        Else
            Return genericLocation.ConvertTo(Of FileLocation)()
        End If

    End Function

    Friend Class JobsConfigJson

        Public Property RegisteredJobs() As New List(Of RegisteredJobJson)

    End Class

    Friend Class RegisteredJobJson

        Public Property Name As String
        Public Property File As String

    End Class

    <Obsolete("Eliminar en febrero 2027")>
    Private Shared Sub MigrateJobsConfig()
        Dim OldFile = Files.AppConfiguration("TalteTix")
        ' Runs only while the new file is absent, so the old file is read once. Deleting it
        ' afterwards keeps this from running again.
        If Not Files.JobsConfiguration.Exists AndAlso OldFile.Exists() Then
            Dim uppath As GenericPathString = OldFile.Directory.ToString()
            ' The setter writes the new JSON file, so the Exists check above is true on later
            ' reads.
            RegisteredJobs = OldFile.SydadexHeader.GetItem(Of IEnumerable(Of IRegisteredJob))("RegisteredJobs", uppath)
            OldFile.Delete()
        End If
    End Sub

    Public Shared Function GetJobByName(name As String) As IRegisteredJob
        Return RegisteredJobs.EmptyIfNull().FirstOrDefault(Function(job) job.Name.EsEquivalente(name))
    End Function

End Class
