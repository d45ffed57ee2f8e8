Imports System.ComponentModel

''' <summary>
''' What every window of the application shares: the user's dark mode and beta features (kept in the
''' user settings of the running program) and the sign-in.
''' </summary>
Public Class GlobalApplicationViewModel
    Implements INotifyPropertyChanged

    Public Shared ReadOnly Property Singleton As New GlobalApplicationViewModel

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The user settings of the program (a UserProperties(Of T)); Nothing before the application starts.
    ''' </summary>
    Private ReadOnly Property UserProperties As Object
        Get
            Return SydadexApplication.Current?.UserProperties
        End Get
    End Property

    ''' <summary>
    ''' Setting it writes the user settings at once (UserProperties.UseDarkMode does).
    ''' </summary>
    Public Property UseDarkMode As Boolean
        Get
            Dim p = UserProperties
            Return p IsNot Nothing AndAlso CBool(p.UseDarkMode)
        End Get
        Set(value As Boolean)
            Dim p = UserProperties
            If p IsNot Nothing Then p.UseDarkMode = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(UseDarkMode)))
        End Set
    End Property

    ''' <summary>
    ''' Kept in the user settings and written with their next save.
    ''' </summary>
    Public Property ShowBetaFeatures As Boolean
        Get
            Dim p = UserProperties
            Return p IsNot Nothing AndAlso CBool(p.ShowBetaFeatures)
        End Get
        Set(value As Boolean)
            Dim p = UserProperties
            If p IsNot Nothing Then p.ShowBetaFeatures = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ShowBetaFeatures)))
        End Set
    End Property

    ''' <summary>
    ''' Signs in with the desktop client of the Norteren user pool; WebToken.Current changes when it
    ''' succeeds (the header button and the callers watch it). Errors are shown, not thrown.
    ''' </summary>
    Public Shared Async Sub SignIn()
        Try
            Await WebToken.Authenticate(NorterenUserPool.DesktopApplicationClient)
        Catch ex As Exception
            UserInteraction.Box(ex)
        End Try
    End Sub

End Class
