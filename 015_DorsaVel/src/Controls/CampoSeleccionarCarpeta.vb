' The folder version of the file field: the button opens a folder dialog, typed text is turned
' back into a DirectoryInfo value, and the value is shown relative to RelativePathFromDirectory
' when the folder lies inside it. Relative text is resolved against that same directory.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Sql

Namespace Controls
Public Class CampoSeleccionarCarpeta
    Inherits TextBoxConBoton

    Public Shared ReadOnly RelativePathFromDirectoryProperty As DependencyProperty = DependencyProperty.Register("RelativePathFromDirectory", GetType(IO.DirectoryInfo), GetType(CampoSeleccionarCarpeta))

    Shared Sub New()
        TextBoxValue.DisplayMemberPathProperty.OverrideMetadata(GetType(CampoSeleccionarCarpeta), New FrameworkPropertyMetadata("FullName", AddressOf ValueChanged))
    End Sub

    Public Property RelativePathFromDirectory As IO.DirectoryInfo
        Get
            Return GetValue(RelativePathFromDirectoryProperty)
        End Get
        Set(value As IO.DirectoryInfo)
            SetValue(RelativePathFromDirectoryProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' A fallback starting folder for the dialog, used only when the current text gives no
    ''' directory.
    ''' </summary>
    Public Property CarpetaInicial As String

    Private _titulo As String
    Public Property Titulo As String
        Get
            ' A null or empty title falls back to the localized default literal.
            If String.IsNullOrEmpty(_titulo) Then
                Return ValmeZo.Language.Literals.SelectADirectory
            Else
                Return _titulo
            End If
        End Get
        Set(value As String)
            _titulo = value
        End Set
    End Property

    Sub New()
        Me.ButtonCommand = New Comando(AddressOf BuscarDirectorio)
    End Sub

    Private Sub BuscarDirectorio()
        Dim o = New SelectFolderDialogOptions With {.Title = Titulo}
        ' FirstNotNull picks the folder typed in the box first, and CarpetaInicial only when the
        ' text gives Nothing.
        o.InitialDirectory = {GetCurrentDirectoryInfo(), CarpetaInicial.ToDirectoryInfo}.FirstNotNull()
        ' If the control is not hosted in a window, GetWindow returns Nothing.
        o.CallingWindow = Window.GetWindow(Me)
        Dim f = SelectFolderDialog.SelectFolder(o)
        If f IsNot Nothing Then
            Value = f
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        MyBase.OnTextChanged(e)
        ' Text that was written from the value is skipped, so rendering Value does not feed back
        ' into Value.
        If IsUpdatingTextFromValue = False Then
            Dim archivo = GetCurrentDirectoryInfo()
            IsUpdatingValueFromText = True
            Value = archivo
            IsUpdatingValueFromText = False
        End If
    End Sub

    Protected Overrides Function TextoDelValue() As String
        Dim dir = TryCast(Value, IO.DirectoryInfo)
        ' The relative form is used only when the folder lies inside RelativePathFromDirectory; a
        ' folder elsewhere keeps its full path.
        If RelativePathFromDirectory IsNot Nothing AndAlso dir IsNot Nothing AndAlso RelativePathFromDirectory.Contains(dir) Then
            Return RelativePathFromDirectory.RelativePath(dir)
        Else
            Return MyBase.TextoDelValue
        End If
    End Function

    ''' <summary>
    ''' Rooted text is used directly, and relative text is joined to RelativePathFromDirectory.
    ''' Without that directory, or when the path is malformed and throws, the result is Nothing.
    ''' </summary>
    Private Function GetCurrentDirectoryInfo() As IO.DirectoryInfo
        Try
            If IO.Path.IsPathRooted(Text) Then
                Return New IO.DirectoryInfo(Text)
            ElseIf RelativePathFromDirectory IsNot Nothing Then
                Return RelativePathFromDirectory.CombineDirectory(Text)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

End Class
End Namespace
