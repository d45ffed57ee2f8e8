Namespace TypeDescriptors

    ''' <summary>
    ''' Settings of the running program the XAML reads through x:Static.
    ''' </summary>
    Public Class FirebirdConfiguracion

        ''' <summary>
        ''' The program runs under a debugger: the screens show what only a developer needs (the real SQL sent).
        ''' </summary>
        Public Shared ReadOnly Property DebugMode As Boolean
            Get
                Return Debugger.IsAttached
            End Get
        End Property

    End Class

End Namespace
