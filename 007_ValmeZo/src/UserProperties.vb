' Per-user settings kept in a file and written back by Save, which serializes the whole object to
' FileInfo. The constructor takes that file from the subclass's FicheroSettings. Read either loads
' an instance or creates a new one, then hooks the recent-files list so that every change to it
' saves. Setting UseDarkMode also saves at once.
Option Strict On
Imports System.IO
Imports Sydadex.Sql

Public MustInherit Class UserProperties(Of T As RecentFile)
    Implements IUserProperties(Of T)

    Public FileInfo As FileInfo

    Public Sub Save()
        FileInfo.TryWriteText(Me.SydadexSerialize)
    End Sub

    Protected MustOverride ReadOnly Property FicheroSettings As FileInfo

    Sub New()
        FileInfo = FicheroSettings
    End Sub

    Protected Overridable Sub SubscribeCollectionsChanged()
        AddHandler RecentFiles.CollectionChanged, Sub(sender, e) Save()
    End Sub

    ''' <summary>
    ''' Only a freshly created instance gets FileInfo set to fi; a deserialized one keeps the value
    ''' set by its constructor or by deserialization.
    ''' </summary>
    Protected Shared Function Read(Of TProperties As UserProperties(Of T))(ByVal fi As FileInfo) As TProperties
        Dim properties As TProperties = Nothing
        If fi.ExistsNow Then properties = fi.TrySydadexDeserialize(Of TProperties)
        If properties Is Nothing Then
            properties = CType(Activator.CreateInstance(GetType(TProperties)), TProperties)
            properties.FileInfo = fi
        End If
        ' The handler is attached only after loading, so filling RecentFiles during
        ' deserialization triggers no saves.
        properties.SubscribeCollectionsChanged()
        Return properties
    End Function

    Property RecentFiles As New RecentFileCollection(Of T)
    Private ReadOnly Property RecentFilesNew As IEnumerable(Of T) Implements IUserProperties(Of T).RecentFiles
        Get
            Return RecentFiles
        End Get
    End Property

    Private _UseDarkMode As Boolean
    Property UseDarkMode As Boolean
        Set(value As Boolean)
            _UseDarkMode = value
            Save()
        End Set
        Get
            Return _UseDarkMode
        End Get
    End Property

    ''' <summary>
    ''' Unlike UseDarkMode, setting this does not save; the change reaches the file only on the next
    ''' Save.
    ''' </summary>
    Property ShowBetaFeatures As Boolean = False
End Class
