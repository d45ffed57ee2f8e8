' A file selection field that also resolves a bare program name through Files.FindExecutable and
' flags an error whenever its value is not an existing file.
Imports System.Windows
Imports ValmeZo

Namespace BellaLin.View
Public Class ExecutableFileField
	Inherits Wpf.Controls.CampoSeleccionarArchivo

	Sub New()

	End Sub

	Protected Overrides Sub OnValueChanged(e As DependencyPropertyChangedEventArgs)
		MyBase.OnValueChanged(e)
		CheckErrors()
	End Sub

	Protected Overrides Function GetCurrentFileInfo() As IO.FileInfo
		Dim defaultFile As IO.FileInfo = MyBase.GetCurrentFileInfo()
		' The executable search runs only when the base lookup returns Nothing and the text is a
		' valid filename pattern.
		If defaultFile Is Nothing And Text.IsValidFilenamePattern Then
			Return Files.FindExecutable(Text)
		Else
			Return defaultFile
		End If

	End Function

	Protected Overrides Sub UpdateValueFromText()
		MyBase.UpdateValueFromText()

		' Replaces the typed text with the text for the resolved value, and leaves it unchanged
		' when nothing resolved.
		If Value IsNot Nothing Then
			Text = TextoDelValue()
		End If

		CheckErrors()

	End Sub

	Private Sub CheckErrors()
		' Nothing, or any value that is not a FileInfo, counts as an error, as does a FileInfo
		' whose file is missing.
		HasError = Not TypeOf Value Is IO.FileInfo OrElse Not DirectCast(Value, IO.FileInfo).Exists
	End Sub

End Class
End Namespace
