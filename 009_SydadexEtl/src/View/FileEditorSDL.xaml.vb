' Hosts an SDL file in an editor tab whose DataContext is a FileSDLViewModel, from which it reads
' the file and the modified flag. The EngineContext dependency property is forwarded to the
' embedded SDLEditor whenever it changes. Both constructors share Initialize; the job-type
' constructor then builds a new SDL object and copies its SQL into the view model.
Imports System.IO
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class FileEditorSDL
    Inherits TabBase
    Implements IFileEditor

    ''' <summary>
    ''' Registered with a change callback, so each new value set here also reaches the SDLEditor.
    ''' </summary>
    Public Shared ReadOnly EngineContextProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(EngineContext),
            GetType(ValmeZo.EngineContext),
            GetType(FileEditorSDL),
            New FrameworkPropertyMetadata(AddressOf OnEngineContextChanged))

    Public Property EngineContext As ValmeZo.EngineContext
        Get
            Return GetValue(EngineContextProperty)
        End Get
        Set(value As ValmeZo.EngineContext)
            SetValue(EngineContextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Copies the new context straight onto the inner SDLEditor; clearing the property passes
    ''' Nothing along.
    ''' </summary>
    Private Shared Sub OnEngineContextChanged(fe As FileEditorSDL, e As DependencyPropertyChangedEventArgs)
        fe.SDLEditor.EngineContext = e.NewValue
    End Sub


    Public ReadOnly Property File As FileInfo Implements IFileEditor.File
        Get
            Return ViewModel.FileInfo
        End Get
    End Property

    ''' <summary>
    ''' Casts DataContext on every call, so DataContext must stay a FileSDLViewModel for File,
    ''' EstaModificado and the constructors to work.
    ''' </summary>
    Private Function ViewModel() As FileSDLViewModel
        Return Me.DataContext
    End Function

#Region "Constructor"

    Public Sub New(read As DorsaVel.ReadFileOutput, app As App)
        Initialize(read, app)
    End Sub

    ''' <summary>
    ''' Initialize must run first: it creates SDLEditor through InitializeComponent and the view
    ''' model, and both are used on the next two lines.
    ''' </summary>
    Public Sub New(jobType As Type, app As App)
        Initialize(Nothing, app)
        SDLEditor.CreateNewSDLObject(jobType)
        ViewModel.Texto = SDLEditor.SQL
    End Sub

    ''' <summary>
    ''' Initialize passes Nothing as the file read when the job-type constructor calls it.
    ''' </summary>
    Private Sub Initialize(read As DorsaVel.ReadFileOutput, app As App)
        InitializeComponent()
        DataContext = New FileSDLViewModel(Me, read, app)
        BotonesAcciones = New RibbonAccionesEjecutarSDL(Me)
    End Sub

#End Region

    Public Overrides Function EstaModificado() As Boolean
        Return ViewModel.Modificado
    End Function

End Class
End Namespace
