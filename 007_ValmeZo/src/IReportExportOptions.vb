Imports System.IO
Imports Sydadex.Sql

''' <summary>
''' ExportInTempFolder defaults to True, and then the system temp folder is used, so by default
''' ExportDirectory does not decide where the file goes.
''' </summary>
<SDL("REPORT EXPORT OPTIONS")>
Public Interface IReportExportOptions
    ''' <summary>
    ''' Indicates if the resulting file will be generated on the TEMP folder. 
    ''' When it is True, the system temp folder is used.
    ''' </summary>
    <DefaultValue(True)> Property ExportInTempFolder As Boolean
    ''' <summary>
    ''' It can be an absolute path or a relative path to the preferred directory (different for each user and component).
    ''' When it is empty or NULL, the user's preferred directory is used.
    ''' </summary>
    Property ExportDirectory As DirectoryInfo

    Property DocumentName As String
    Property Title As String
    Property Author As String
    Property KeyWords As String
    Property Subject As String
End Interface
