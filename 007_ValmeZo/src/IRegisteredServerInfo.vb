' Exposes a server's name together with the catalogs, query reports and accessible paths it
' offers, all read-only through the interface. RegisteredServerInfo carries the same data with
' settable properties, so a caller can fill one in and hand it out as IRegisteredServerInfo.
Imports Sydadex.Sql

<SDL(NameOf(IRegisteredServerInfo))>
Public Interface IRegisteredServerInfo

    ReadOnly Property Name As String


    ReadOnly Property Catalogs As IEnumerable(Of CatalogDefinition)

    ReadOnly Property Reports As IEnumerable(Of QueryReportDefinition)
    ReadOnly Property AccessiblePaths As IEnumerable(Of AccessiblePath)

End Interface

Public Class RegisteredServerInfo
    Implements IRegisteredServerInfo

    Public Property Name As String Implements IRegisteredServerInfo.Name

    Public Property Catalogs As IEnumerable(Of CatalogDefinition) Implements IRegisteredServerInfo.Catalogs

    Public Property Reports As IEnumerable(Of QueryReportDefinition) Implements IRegisteredServerInfo.Reports
    Public Property AccessiblePaths As IEnumerable(Of AccessiblePath) Implements IRegisteredServerInfo.AccessiblePaths
End Class
