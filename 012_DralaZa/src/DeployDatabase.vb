' Defines a database whose connection is the data source given to its constructor, and two entity
' classes that the TableName attribute maps to its Deployments and ExecutedTests tables. Both rows
' record the computer, a required start date and a nullable end date.
Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployDatabase
    Inherits Database
    
    Public Sub New(ds As IDataSource)
        ' Stores the supplied data source as this database's connection.
        Me.Connection = ds
    End Sub
    
End Class

<TableName(GetType(DeployDatabase), "Deployments")>
Public Class DeploymentsRow
    Inherits Entity
    
    <PrimaryKey(PkType.User)>
    Public Property DeploymentId As Integer

    ''' <summary>
    ''' Initialized from Device.ComputerName when the object is constructed, so new rows default to
    ''' the current machine unless reassigned.
    ''' </summary>
    Public Property Computer As String = Device.ComputerName
    
    Public Property AmazonDirectory As String

    Public Property Name As String

    Public Property Version As String

    Public Property IsRTM As Boolean?

    Public Property HistoryFile As String

    Public Property StartDate As Date

    Public Property EndDate As Date?

End Class

<TableName(GetType(DeployDatabase), "ExecutedTests")>
Public Class ExecutedTestsRow
    Inherits Entity


    <PrimaryKey(PkType.User)>
    Public Property ExecutedTestsId As Integer

    Public Property Computer As String = Device.ComputerName

    Public Property ProjectName As String
    
    Public Property Version As String

    Public Property FailedTests As Integer?

    Public Property StartDate As Date

    Public Property EndDate As Date?

    ''' <summary>
    ''' Both file-path and URL columns carry a 200-character MaxLength attribute.
    ''' </summary>
    <MaxLength(200)>
    Public Property HtmlResultsFile As String

    <MaxLength(200)>
    Public Property ResultsUrl As String
    
End Class
