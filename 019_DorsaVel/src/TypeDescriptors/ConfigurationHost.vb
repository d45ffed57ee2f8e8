Namespace TypeDescriptors

    ''' <summary>
    ''' The program's settings as a resource the XAML can bind to ({Binding DebugMode, Source={StaticResource ...}}).
    ''' </summary>
    Public Class ConfigurationHost

        Public ReadOnly Property DebugMode As Boolean
            Get
                Return FirebirdConfiguracion.DebugMode
            End Get
        End Property

        Public ReadOnly Property UseDarkMode As Boolean
            Get
                Return GlobalApplicationViewModel.Singleton.UseDarkMode
            End Get
        End Property

        Public ReadOnly Property ShowBetaFeatures As Boolean
            Get
                Return GlobalApplicationViewModel.Singleton.ShowBetaFeatures
            End Get
        End Property

    End Class

End Namespace
