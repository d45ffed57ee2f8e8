Imports System.Threading
Imports System.Windows.Input
Imports System.Windows.Media
Imports DralaZa

''' <summary>
''' How the splash window of a program looks.
''' </summary>
Public Class SplashScreenOptions
    Public Property BackgroundColorBrush As Brush
End Class

''' <summary>
''' The application of the desktop programs: it reads the user's properties, loads the theme, opens
''' the main window the program makes (<see cref="NewMainWindow"/>) and ends when it closes.
''' </summary>
Public Class SydadexApplication
    Inherits Application

    Public Sub New()
        ShutdownMode = ShutdownMode.OnExplicitShutdown
        AddHandler DispatcherUnhandledException, Sub(s, e) _IsCrashing = True
    End Sub

    ''' <summary>
    ''' True once an exception reached the dispatcher unhandled: the program is ending (the windows
    ''' don't ask to save).
    ''' </summary>
    Public ReadOnly Property IsCrashing As Boolean
        Get
            Return _IsCrashing
        End Get
    End Property
    Private _IsCrashing As Boolean

    Public Shared Shadows ReadOnly Property Current As SydadexApplication
        Get
            Return TryCast(Application.Current, SydadexApplication)
        End Get
    End Property

    ''' <summary>
    ''' The user's properties (recent files and the like), read at start.
    ''' </summary>
    Public ReadOnly Property UserProperties As IUserProperties(Of RecentFile)
        Get
            Return _UserProperties
        End Get
    End Property
    Private _UserProperties As IUserProperties(Of RecentFile)

    ''' <summary>
    ''' The name of the DevExpress palette of the windows, once <see cref="InitialLoadTheme"/> ran.
    ''' </summary>
    Public ReadOnly Property ThemeName As String
        Get
            Return _ThemeName
        End Get
    End Property
    Private _ThemeName As String

    Public Overridable Function NewMainWindow() As Window
        Return Nothing
    End Function

    Public Overridable ReadOnly Property ThemePaletteName As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' True while a main window holds a document (closing asks first).
    ''' </summary>
    Public Overridable ReadOnly Property IsAnyDocumentOpened As Boolean
        Get
            Return Windows.OfType(Of MainWindowBase).Any(Function(w) w.IsAnyDocumentOpened)
        End Get
    End Property

    Protected Overridable Function ReadUserProperties() As IUserProperties(Of RecentFile)
        Return Nothing
    End Function

    Protected Overridable Sub InitialLoadTheme()
        _ThemeName = ThemePaletteName
    End Sub

    ''' <summary>
    ''' The document of the active window, for the environment information and error reports.
    ''' </summary>
    Public Overridable Function GetDocumentInfo() As DocumentInfo
        Return Nothing
    End Function

    Public Overridable Function GetSplashScreenOptions() As SplashScreenOptions
        Return Nothing
    End Function

    Protected Overrides Sub OnStartup(e As StartupEventArgs)
        MyBase.OnStartup(e)
        Resources.MergedDictionaries.Add(New ResourceDictionary With {.Source = Recursos.CreateResourceUri("/Themes/Recursos.xaml")})
        _UserProperties = ReadUserProperties()
        InitialLoadTheme()
        Dim w = NewMainWindow()
        If w Is Nothing Then
            Shutdown()
            Return
        End If
        MainWindow = w
        AddHandler w.Closed, AddressOf OnMainWindowClosed
        w.Show()
    End Sub

    ''' <summary>
    ''' The program ends when its main window closes (unless its ShutdownMode waits for the others).
    ''' </summary>
    Protected Overridable Sub OnMainWindowClosed(sender As Object, e As EventArgs)
        If ShutdownMode <> ShutdownMode.OnLastWindowClose OrElse Windows.Count = 0 Then Shutdown()
    End Sub

    ''' <summary>
    ''' Runs a long action with the wait cursor.
    ''' </summary>
    Public Shared Sub ExecuteLongAction(action As Action, Optional message As String = Nothing)
        ExecuteLongFunction(Function()
                                action()
                                Return True
                            End Function, message)
    End Sub

    Public Shared Function ExecuteLongFunction(Of T)(f As Func(Of T), Optional message As String = Nothing) As T
        Dim previous = Mouse.OverrideCursor
        Mouse.OverrideCursor = Cursors.Wait
        Try
            Return f()
        Finally
            Mouse.OverrideCursor = previous
        End Try
    End Function

    ''' <summary>
    ''' Brings to the front the other instance of the program that has the location open; False when none has it.
    ''' </summary>
    Public Shared Function TryActivateExistingInstance(location As ILocation) As Boolean
        Dim other = Instances.Find(location)
        If other Is Nothing OrElse other.IsCurrent Then Return False
        Try
            AppActivate(other.ProcessId)
        Catch ex As ArgumentException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Ends this instance when another instance of the program is running (the document it held was closed).
    ''' </summary>
    Public Shared Sub CloseCurrentApplicationIfOtherOpened()
        If Instances.Others.Any Then Current?.Shutdown()
    End Sub

End Class

''' <summary>
''' The running application, under its older name.
''' </summary>
Public Module CronoApplication

    Public ReadOnly Property Current As SydadexApplication
        Get
            Return SydadexApplication.Current
        End Get
    End Property

    ''' <summary>
    ''' The pixels per DIP of the main window (1 without one).
    ''' </summary>
    Public ReadOnly Property PixelsPerDip As Double
        Get
            Dim w = Application.Current?.MainWindow
            Return If(w Is Nothing, 1.0, VisualTreeHelper.GetDpi(w).PixelsPerDip)
        End Get
    End Property

End Module

''' <summary>
''' The main window of the programs (a DevExpress themed window).
''' </summary>
Public Class MainWindowBase
    Inherits DevExpress.Xpf.Core.ThemedWindow

    ''' <summary>
    ''' True while the window holds a document; closing it asks first.
    ''' </summary>
    Public Overridable ReadOnly Property IsAnyDocumentOpened As Boolean
        Get
            Return False
        End Get
    End Property

End Class

''' <summary>
''' A launch of the program while another instance runs: the arguments it hands to the running one.
''' The running instance holds <see cref="LockFile"/>; a new launch writes its attempt into it and
''' deletes it to give the signal, and the running instance reads the attempts and writes the file
''' back empty.
''' </summary>
Public Class InstanceAttempt

    Public Property ProcessId As Integer
    Public Property Parameters As String()

    Public Shared ReadOnly Property LockFile As FileInfo
        Get
            Return New FileInfo(Path.Combine(Path.GetTempPath(), Reflection.Assembly.GetEntryAssembly()?.GetName().Name & ".instances"))
        End Get
    End Property

    Private Shared ReadOnly Property PendingFile As FileInfo
        Get
            Return New FileInfo(LockFile.FullName & ".pending")
        End Get
    End Property

    Private Shared Function Read(f As FileInfo) As List(Of InstanceAttempt)
        f.Refresh()
        If Not f.Exists Then Return New List(Of InstanceAttempt)
        Return If(File.ReadAllText(f.FullName).TrySydadexDeserialize(Of List(Of InstanceAttempt)), New List(Of InstanceAttempt))
    End Function

    ''' <summary>
    ''' Hands the parameters to the running instance.
    ''' </summary>
    Public Shared Sub Send(parameters As String())
        Dim attempts = Read(PendingFile)
        attempts.Add(New InstanceAttempt With {.ProcessId = Environment.ProcessId, .Parameters = parameters})
        File.WriteAllText(PendingFile.FullName, attempts.SydadexSerialize)
        LockFile.Refresh()
        If LockFile.Exists Then LockFile.Delete()
    End Sub

    ''' <summary>
    ''' The attempts handed over since the last call.
    ''' </summary>
    Public Shared Function LockFileAndRead() As List(Of InstanceAttempt)
        Dim attempts = Read(PendingFile)
        If PendingFile.Exists Then PendingFile.Delete()
        Return attempts
    End Function

    ''' <summary>
    ''' Writes the lock file back (empty), ready for the next launch.
    ''' </summary>
    Public Shared Sub SaveAndUnlockFile()
        File.WriteAllText(LockFile.FullName, String.Empty)
    End Sub

End Class

''' <summary>
''' The start of the desktop programs.
''' </summary>
Public Module Start

    ''' <summary>
    ''' Runs the program's application (its Application.xaml first).
    ''' </summary>
    Public Sub Main(Of T As {SydadexApplication, New})()
        Dim app As New T
        app.GetType().GetMethod("InitializeComponent")?.Invoke(app, Nothing)
        app.Run()
    End Sub

    ''' <summary>
    ''' Runs the program unless another instance of it runs: then the arguments go to that one.
    ''' </summary>
    Public Sub SingleInstance(Of T As {SydadexApplication, New})(args As String())
        Dim created As Boolean
        Using m As New Mutex(True, "Local\" & Reflection.Assembly.GetEntryAssembly()?.GetName().Name, created)
            If Not created Then
                InstanceAttempt.Send(args)
                Return
            End If
            InstanceAttempt.SaveAndUnlockFile()
            Main(Of T)()
        End Using
    End Sub

End Module
