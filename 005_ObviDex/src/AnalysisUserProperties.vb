' Holds the logged user's analysis settings, read from the analysis configuration file into one
' shared instance. The settings file path comes from a shared property, so the shared Read can use
' it before any instance exists. The instance override returns the same path to the base class.
' The default indexed property reads and changes a catalog's preferred language through
' RecentCatalog.
Imports System.IO
Imports ValmeZo

''' <summary>
'''     Returns the configured properties of the logged user
''' </summary>
Public Class AnalysisUserProperties
    Inherits UserProperties(Of AnalysisRecentFile)
    Implements IAnalysisUserProperties

    ''' <summary>
    ''' Read runs once, when the class's shared members are first initialized, and every caller then
    ''' shares that instance.
    ''' </summary>
    Public Shared ReadOnly Property Singleton As AnalysisUserProperties = Read()

    Default Public Property IdiomaPreferidoDelCatalogo(cat As ICommonCatalog) As Languages
        Get
            ' A Nothing catalog gives Unknown instead of a lookup, and the setter below ignores
            ' it.
            If cat Is Nothing Then
                Return Languages.Unknown
            End If
            Return RecentCatalog.GetCatalogPreferredLanguage(cat)
        End Get
        Set(value As Languages)
            If cat Is Nothing Then
                Return
            End If

            RecentCatalog.ChangeCatalogPreferredLanguage(cat, value)
        End Set
    End Property

#Region "Settings file"
    Private Shared ReadOnly Property _FicheroSettings As FileInfo
        Get
            Return Files.AnalysisConfiguration
        End Get
    End Property

    Protected Overrides ReadOnly Property FicheroSettings As FileInfo
        Get
            Return _FicheroSettings
        End Get
    End Property
#End Region

    Public Overloads Shared Function Read() As AnalysisUserProperties
        ' Overloads hides the base Read and calls its generic form with this type and the shared
        ' settings file.
        Return UserProperties(Of AnalysisRecentFile).Read(Of AnalysisUserProperties)(_FicheroSettings)
    End Function
End Class
