Namespace Controls

    ''' <summary>
    ''' The button in a window's header that shows who is signed in (<see cref="WebToken.Current"/>)
    ''' and signs in when pressed.
    ''' </summary>
    Public Class WindowHeaderAuthenticationButton
        Inherits Button

        Public Sub New()
            Margin = New Thickness(2, 0, 2, 0)
            ShowUser()
            AddHandler WebToken.WebTokenChanged, AddressOf OnWebTokenChanged
            AddHandler Unloaded, Sub() RemoveHandler WebToken.WebTokenChanged, AddressOf OnWebTokenChanged
        End Sub

        Private Sub OnWebTokenChanged(sender As Object, e As EventArgs)
            Dispatcher.BeginInvoke(Sub() ShowUser())
        End Sub

        Private Sub ShowUser()
            Content = If(WebToken.Current?.DisplayName, Literals.LogInVerb)
        End Sub

        Protected Overrides Sub OnClick()
            MyBase.OnClick()
            GlobalApplicationViewModel.SignIn()
        End Sub

    End Class

End Namespace
