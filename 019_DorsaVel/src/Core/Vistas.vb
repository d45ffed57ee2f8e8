''' <summary>
''' A name with the icon that shows it (the columns offered by the reports' dialogs).
''' </summary>
Public Class NameWithIcon
    Public Property Name As String
    Public Property Icon As System.Windows.Media.ImageSource
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

Namespace Reports

    ''' <summary>
    ''' A panel that takes the business items dropped or double-clicked in a catalog tree.
    ''' </summary>
    Public Interface IBusinessItemReceiver
        Sub RecibirObjeto(o As ICommonBusinessItem)
    End Interface

    ''' <summary>
    ''' Where the catalog is chosen from: the disk or a server.
    ''' </summary>
    Public Enum VistasSeleccionCatalogo
        Local
        Server
    End Enum

End Namespace

Namespace Paneles

    ''' <summary>
    ''' The pages of the environment information panel.
    ''' </summary>
    Public Enum PanelEnvironmentInformationViews
        Runtime
        User
        Document
        Server
        Installation
    End Enum

    ''' <summary>
    ''' The page the global options panel opens with.
    ''' </summary>
    Public Enum PanelGlobalOptionsViews
        General
    End Enum

    Public Enum PanelExportJobViews
        General
    End Enum

    Public Enum PanelEmergencyStartViews
        General
    End Enum

    Public Enum PanelNorterenProjectPropertiesViews
        General
    End Enum

    ''' <summary>
    ''' How <see cref="PanelEditObject"/> shows the object.
    ''' </summary>
    Public Class PanelEditObjectOptions
        Public Property Title As String
        ''' <summary>
        ''' Only these properties (all when Nothing).
        ''' </summary>
        Public Property DisplayProperties As IEnumerable(Of String)
        Public Property IgnoreProperties As IEnumerable(Of String)
        Public Property PropertiesMetadata As Dictionary(Of String, PropertyDisplayMetadata)
        ''' <summary>
        ''' The width of the labels (measured when Nothing).
        ''' </summary>
        Public Property LabelsWidth As Double?
        Public Property MinHeight As Double
        Public Property StartSize As Size?
    End Class

End Namespace
