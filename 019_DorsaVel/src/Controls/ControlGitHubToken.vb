' Shows GitHub credentials and the details read for them in a WPF control whose look comes from a
' XAML template. Setting GitHubToken fires a change callback that builds a fresh
' GithubTokenInfoViewModel. The callback publishes it through the read-only TokenInfo property for
' the template to bind to, and reads its data only when a token string is present.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports DorsaVel.Classes
Imports DorsaVel.ViewModels

Namespace Controls

Public Class ControlGitHubToken
	Inherits Control

	''' <summary>
	''' Runs once for the type. The template stored in the dictionary under the ControlGitHubToken
	''' type key becomes the default Template of every instance, so no Style is needed to give the
	''' control its look.
	''' </summary>
	Shared Sub New()
		Dim dic As New ResourceDictionary With {
			.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/ControlGitHubTokenTemplate.xaml",
			UriKind.Absolute)
		}

		TemplateProperty.OverrideMetadata(GetType(ControlGitHubToken), New FrameworkPropertyMetadata(dic(GetType(ControlGitHubToken))))
	End Sub

	Public Shared ReadOnly GitHubTokenProperty As DependencyProperty = DependencyProperty.Register("GitHubToken", GetType(IGitHubToken), GetType(ControlGitHubToken) _
																				  , New FrameworkPropertyMetadata(AddressOf OnGitHubTokenPropertyChanged))

	Public Property GitHubToken As GitHubCredentials
		Get
			Return GetValue(GitHubTokenProperty)
		End Get
		Set(value As GitHubCredentials)
			SetValue(GitHubTokenProperty, value)
		End Set
	End Property

	Private Shared Sub OnGitHubTokenPropertyChanged(cgt As ControlGitHubToken, e As DependencyPropertyChangedEventArgs)
		cgt.UpdateTokenInfo()
	End Sub


	Private Shared ReadOnly TokenInfoPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("TokenInfo", GetType(GithubTokenInfoViewModel), GetType(ControlGitHubToken) _
																				  , New FrameworkPropertyMetadata(Nothing))

	Public Shared TokenInfoProperty As DependencyProperty = TokenInfoPropertyKey.DependencyProperty

	Public ReadOnly Property TokenInfo As GithubTokenInfoViewModel
		Get
			Return GetValue(TokenInfoProperty)
		End Get
	End Property

	''' <summary>
	''' Each change replaces the view model, so bindings to TokenInfo receive a new object. It is
	''' published before ReadAll runs, so the template is already bound while data is read. With no
	''' credentials or a null Token, the view model is still set but nothing is read.
	''' </summary>
	Private Sub UpdateTokenInfo()
		Dim vm As New GithubTokenInfoViewModel(GitHubToken)
		SetValue(TokenInfoPropertyKey, vm)

		If GitHubToken?.Token IsNot Nothing Then vm.ReadAll()

	End Sub

End Class
End Namespace
