''' <summary>
''' Plain data object holding a job's name and file location.
''' </summary>
Public Class RegisteredJob
    Implements IRegisteredJob
    Public Property Name As String Implements IRegisteredJob.Name

    Public Property File As FileLocation Implements IRegisteredJob.File

End Class
