' Lets the user edit one file store through three vendor-specific views: generic, Amazon and
' Google. Each view edits its own store instance. The constructor copies the incoming store into
' the matching instance and remembers which view to open. The Loaded handler switches to that
' view. GuardarCambios checks the store that CurrentStore currently returns, resolves its
' directory with the project's engine context and the panel's credentials, and then accepts.
' ShowDialog returns the edited instance when the window is accepted and the original store when
' it is not.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View

Partial Public Class PanelFileStore
    Inherits DorsaVel.Paneles.PanelBase


    ''' <summary>
    ''' Set from the start view when the panel loads; CurrentStore reads it on every access.
    ''' </summary>
    Public Property SelectedView As PanelFileStoreViews

    Public ReadOnly Property CurrentStore As FileStore
        Get
            ' Any value other than Generic or Amazon falls through to the Google store.
            Select Case SelectedView
                Case PanelFileStoreViews.Generic
                    Return GenericFileStore
                Case PanelFileStoreViews.Amazon
                    Return AmazonFileStore
            End Select
            Return GoogleFileStore
        End Get
    End Property

    ''' <summary>
    ''' Each vendor keeps its own instance for the panel's lifetime, so switching views does not
    ''' lose what was entered in another view.
    ''' </summary>
    Public ReadOnly Property GenericFileStore As New GenericFileStore

    Public ReadOnly Property AmazonFileStore As New AmazonFileStore() With {.Location = "s3://bucket-name/directory-name"}

    Public ReadOnly Property GoogleFileStore As New GoogleFileStore()

    Public ReadOnly Property Credentials As ObservableCollection(Of IVendorCredentials)

    Public ReadOnly Property Project As Proyecto
    Private _startView As PanelFileStoreViews

    Sub New(p As Proyecto, store As FileStore, credentials As ObservableCollection(Of IVendorCredentials))
        MyBase.New(ValmeZo.Language.Literals.Storage)

        ' Llamada necesaria para diseñador.
        InitializeComponent()
        _Project = p
        _Credentials = credentials
        ' The incoming values are copied into the matching instance, which is what the panel
        ' edits. ShowDialog returns that instance, not the object passed in. A store of any other
        ' type leaves _startView at the enum's default value.
        If TypeOf store Is GenericFileStore Then
            store.Cast(Of GenericFileStore).CopyPropertiesInto(GenericFileStore)
            _startView = PanelFileStoreViews.Generic
        ElseIf TypeOf store Is AmazonFileStore Then
            store.Cast(Of AmazonFileStore).CopyPropertiesInto(AmazonFileStore)
            _startView = PanelFileStoreViews.Amazon
        ElseIf TypeOf store Is GoogleFileStore Then
            store.Cast(Of GoogleFileStore).CopyPropertiesInto(GoogleFileStore)
            _startView = PanelFileStoreViews.Google
        End If
        StartSize = New Size(MinWidth, MinHeight)
        IsHeightSizable = False

        DataContext = New Clon(Me)
    End Sub

    Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The start view is applied once the panel has loaded, and then the properties are
        ' re-announced so the bindings show the chosen view.
        SelectedView = _startView
        NotifySomePropertiesMightHaveChanged()
    End Sub

    Public Overrides Function GuardarCambios() As Boolean

        If CurrentStore.Name.IsNullOrEmpty Then
            Box(ValmeZo.Language.Literals.TheNameMustBeSpecified)
            Return False
        End If

        If CurrentStore Is GenericFileStore Then

            If GenericFileStore.Location.IsNullOrEmpty Then
                Box(ValmeZo.Language.Literals.YouMustSpecifyAValidLocation)
                Return False
            End If
        ElseIf CurrentStore Is AmazonFileStore Then
            ' The location counts as valid only if it resolves to an S3 directory location; any
            ' other result, or a different location type, is rejected with the location quoted in
            ' the message.
            If Not TypeOf TryToDirectoryLocation(AmazonFileStore.Location) Is DralaZa.AmazonS3DirectoryLocation Then
                Box(String.Format(ValmeZo.Language.Literals.UrlNotRecognizedAsAwsS3ValidAddressParameterBetweenParentheses, AmazonFileStore.Location))
                Return False
            End If
        End If
        Dim context = Project.CreateEngineContext


        ' Resolving the directory may need vendor credentials, so the context's environment
        ' receives a list copy of the panel's credentials.
        context.Environment.Cast(Of EtlEnvironment).Credentials = Credentials.ToList

        Dim folder = CurrentStore.DirectoryLocation(context)

        ' When the store resolves to a local directory, the generic store's location is rewritten
        ' as a path relative to the project folder.
        If TypeOf folder Is DirectoryInfoLocation Then
            GenericFileStore.Location = folder.RelativePathFrom(Project.Carpeta.ToDirectoryLocation)
        End If
        Return True
    End Function

    Public Shared Function ShowDialog(project As Proyecto, store As FileStore, credentials As ObservableCollection(Of Common.IVendorCredentials)) As FileStore
        Dim panel As New PanelFileStore(project, store, credentials)
        ' If the window is accepted, the instance for the selected view is returned; otherwise the
        ' caller gets back the store it passed in.
        If VentanaBase.MostrarVentana(panel) Then Return panel.CurrentStore
        Return store
    End Function

End Class
End Namespace
