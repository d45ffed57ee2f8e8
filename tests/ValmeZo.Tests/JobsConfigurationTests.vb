Imports System.IO
Imports ValmeZo

''' <summary>
''' TalteTix's operations manager lists, adds and removes the jobs of JobsConfiguration, and its Start finds
''' a job given by name there. The configuration folder is pointed at a temporary one.
''' </summary>
Public Class JobsConfigurationTests

    <Fact>
    Public Sub RegisteredJobsAreSavedReadBackAndFoundByName()
        Dim dir = Directory.CreateTempSubdirectory()
        Config.Machine.UseMachineConfiguration = True
        Config.Machine.ConfigurationDirectory = dir
        Dim jobFile As New FileInfo(Path.Combine(dir.FullName, "daily.action.sql"))
        File.WriteAllText(jobFile.FullName, "")

        JobsConfiguration.RegisteredJobs = {New RegisteredJob With {.Name = "Daily load", .File = jobFile.ToFileLocation}}

        Dim jobs = JobsConfiguration.RegisteredJobs.ToList
        Assert.Single(jobs)
        Assert.Equal("Daily load", jobs(0).Name)
        Assert.Equal(jobFile.FullName, jobs(0).File.TryToFileInfo.FullName)
        Assert.Equal(jobFile.FullName, JobsConfiguration.GetJobByName("DAILY LOAD").File.TryToFileInfo.FullName)
        Assert.Null(JobsConfiguration.GetJobByName("weekly"))

        JobsConfiguration.RegisteredJobs = {}
        Assert.Empty(JobsConfiguration.RegisteredJobs)
    End Sub

End Class
