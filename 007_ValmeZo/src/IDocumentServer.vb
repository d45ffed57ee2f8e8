' A document server: where it lives, how its catalog and report files are listed, whether files
' may be published, a demo flag, and nullable times of the last catalog and report updates.
#Region "Imports"

Imports System.Xml.Serialization
Imports Sydadex.Sql

#End Region

#Region "Interfaces"

<SDL("DOCUMENT SERVER")>
Public Interface IDocumentServer

    Property Name As String
    Property Reports As ReportDefinition
    Property Location As String
    Property DisplayModeCatalogs As ServerFilesDisplayMode
    Property DisplayModeReports As ServerFilesDisplayMode

    ReadOnly Property AllowFilePublication As Boolean
    Property IsDemo As Boolean

    'History
    Property LastTimeCatalogsUpdated As Date?
    Property LastTimeReportsUpdated As Date?

End Interface

#End Region
