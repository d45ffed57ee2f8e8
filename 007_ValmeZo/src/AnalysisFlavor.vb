''' <summary>
''' Holds the display settings for an analysis view. It starts as read-only with local documents
''' shown. ServerLocation converts Location on every read and is Nothing when Location is Nothing.
''' Registered servers are shown only when there is no server location. The new-document button is
''' shown only when the view is not read-only.
''' </summary>
Public Class AnalysisFlavor
    Implements IAnalysisFlavor
    Public Property Location As String Implements IAnalysisFlavor.Location
    Public Property IsReadOnly As Boolean = True Implements IAnalysisFlavor.IsReadOnly
    Public Property ShowLocalDocuments As Boolean = True Implements IAnalysisFlavor.ShowLocalDocuments
    Public ReadOnly Property ShowRegisteredServers As Boolean
        Get
            Return ServerLocation Is Nothing
        End Get
    End Property
    Public ReadOnly Property ShowNewDocumentButton As Boolean
        Get
            Return Not IsReadOnly
        End Get
    End Property
    Public ReadOnly Property ServerLocation As IDirectoryLocation
        Get
            Return Location?.ToDirectoryLocation
        End Get
    End Property
End Class
