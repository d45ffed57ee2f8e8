' Offers a choice of interface language as a templated WPF control. Its template, loaded once per
' type from XAML, binds to the UILanguages list and to the SelectedLanguage dependency property.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports ValmeZo.ExtensionesDeLanguages
Imports Sydadex.Sql.CoreModule

Namespace Controls

Public Class ControlLanguage
	Inherits Control

	Shared Sub New()
		Dim dic As New ResourceDictionary With {
			.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/ControlLanguageTemplate.xaml", UriKind.Absolute)
		}

		TemplateProperty.OverrideMetadata(GetType(ControlLanguage), New FrameworkPropertyMetadata(dic(GetType(ControlLanguage))))
	End Sub

	''' <summary>
	''' Registered without metadata, so it has no change callback.
	''' </summary>
	Public Shared ReadOnly SelectedLanguageProperty As DependencyProperty = DependencyProperty.Register("SelectedLanguage", GetType(Languages), GetType(ControlLanguage))

	''' <summary>
	''' Built for each instance when the control is created. Only Languages values that have a UI
	''' translation are kept, each wrapped in an EnumItem. ToList runs the query once, so later
	''' reads of UILanguages return the same items without filtering again.
	''' </summary>
	Private _UILanguages As IEnumerable(Of EnumItem(Of Languages)) = GetEnumValues(Of Languages).
																	Where(Function(lang) lang.IsUITranslationAvailable).
																	Select(Function(lang) New EnumItem(Of Languages)(lang)).
																	ToList

	Public ReadOnly Property UILanguages As IEnumerable(Of EnumItem(Of Languages))
		Get
			Return _UILanguages
		End Get
	End Property

	Public Property SelectedLanguage As Languages
		Get
			Return GetValue(SelectedLanguageProperty)
		End Get
		Set(value As Languages)
			SetValue(SelectedLanguageProperty, value)
		End Set
	End Property

End Class
End Namespace
