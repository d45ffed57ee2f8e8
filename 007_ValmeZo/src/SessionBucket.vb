' Records each application start and copies local diagnostic files into a remote S3 folder tree.
' Every remote folder derives from one base location: a month-and-machine folder for session
' records, a machine folder for history files, and an Exceptions folder. WriteSessionInfo writes
' the session record, then the history file, then calls TryUploadExceptions, all inside one
' AsyncTry call. The class is MustInherit with a protected constructor and only shared members, so
' it is used without instances.
Imports System.IO
Imports Sydadex.Sql

Public MustInherit Class SessionBucket
    Implements IStatic
    Private Shared ReadOnly BucketUri As New Uri("https://app-sessions.s3.eu-west-1.amazonaws.example/")

    ''' <summary>
    ''' Built from BucketUri through InstanceMemorizer.GetOnce under the key "BaseLocation"; every
    ''' other folder in this class hangs off it.
    ''' </summary>
    Friend Shared ReadOnly Property BaseLocation As IAmazonS3DirectoryLocation
        Get
            Return DirectCast(InstanceMemorizer(Of SessionBucket).GetOnce(Function() CObj(GetType(IAmazonS3DirectoryLocation).Create(BucketUri)), "BaseLocation"), IAmazonS3DirectoryLocation)
        End Get
    End Property

    ''' <summary>
    ''' Recomputed from Date.Now on each read, so a process running across a month boundary starts
    ''' writing into the new month's folder.
    ''' </summary>
    Friend Shared ReadOnly Property MonthlyDirectory As IAmazonS3DirectoryLocation
        Get
            Return BaseLocation.CombineDirectory(Date.Now.ToYYYYMM)
        End Get
    End Property

    ''' <summary>
    ''' The folder name joins device id and computer name, e.g. device id g on computer PC1 gives "g
    ''' (PC1)". MachineDirectory uses the same name directly under the base, without the month
    ''' level.
    ''' </summary>
    Friend Shared ReadOnly Property MonthlyMachineDirectory As IAmazonS3DirectoryLocation
        Get
            Return MonthlyDirectory.CombineDirectory($"{Device.DeviceGuid} ({Device.ComputerName})")
        End Get
    End Property

    Friend Shared ReadOnly Property MachineDirectory As IAmazonS3DirectoryLocation
        Get
            Return BaseLocation.CombineDirectory($"{Device.DeviceGuid} ({Device.ComputerName})")
        End Get
    End Property

    Friend Shared ReadOnly Property ExceptionsDirectory As IAmazonS3DirectoryLocation
        Get
            Return BaseLocation.CombineDirectory("Exceptions")
        End Get
    End Property

    Protected Sub New()
    End Sub

    Friend Shared Function Combine(filePath As String) As IFileLocation
        Return BaseLocation.CombineFile(filePath)
    End Function

    Public Shared Sub WriteSessionInfo()
        Dim init As New InitSession(EntryAssembly.Product)
        AsyncTry(
            Sub()
                ' The file name is the current time in ISO 8601 form, so each start gets its own
                ' record inside the month-and-machine folder.
                MonthlyMachineDirectory.
                                        CombineFile($"{Date.Now.Iso8601}.txt").
                                        WriteJson(init.JsonSerialize)

                Dim FichHistorial As FileInfo = Files.HistoryData
                ' VB And evaluates both sides. The history copy is skipped when no history file
                ' exists or in development builds, and otherwise lands under a folder named after
                ' the entry assembly.
                If FichHistorial.Exists And Not EntryAssembly.IsDevelopment Then
                    MachineDirectory.
                                        CombineDirectory(EntryAssembly.AssemblyName).
                                        CombineFile(FichHistorial.Name).
                                        WriteText(FichHistorial.ReadAllText)
                End If

                TryUploadExceptions()

            End Sub)
    End Sub

    Public Shared Sub TryUploadExceptions()
        AsyncTry(Sub() UploadExceptions())
    End Sub

    Private Shared Sub UploadExceptions()
        Const aUpload = "Uploaded"
        Dim dir = SydadexDirectories.ExceptionsDirectory
        ' Outside production nothing is uploaded or deleted; the local files stay as they are.
        If dir.Exists And EntryAssembly.IsProduction Then
            ' ToList takes a snapshot of the listing before the loop starts deleting files.
            Dim lst = dir.GetFiles.ToList
            ' A file moves through two steps over separate runs. First, with no Uploaded header,
            ' its bytes are copied up and the header is stamped with the time. Later it is deleted
            ' once the stamp is more than 7 days old, e.g. DaysAgo 8 deletes it and 7 keeps it.
            For Each fi In lst
                Dim feUp = fi.ReadHeaderProperty(Of Date?)(aUpload)
                If Not feUp.HasValue Then
                    ExceptionsDirectory.CombineFile(fi.Name).WriteBytes(fi.ReadAllBytes)
                    fi.WriteHeaderProperty(aUpload, Date.Now)
                ElseIf feUp.Value.DaysAgo > 7 Then
                    fi.Delete()
                End If
            Next
            ' The local folder is removed once every file in it has been deleted.
            If dir.IsEmptyDirectory Then dir.DeleteIfExists
        End If
    End Sub

End Class
