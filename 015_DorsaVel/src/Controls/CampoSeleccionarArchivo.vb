' A WPF text box with a button for picking one file, keeping the typed text and the file value in
' step. The button opens a single-file dialog configured from this control's dependency
' properties. When other directories are disallowed, a pick outside Directory shows a message and
' reopens the dialog. Typing rebuilds the value from the text, resolving relative text against
' Directory. The shown text is built from the value and can be relative to Directory.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Sql

Namespace Controls
Public Class CampoSeleccionarArchivo
    Inherits TextBoxConBoton

    Public Shared ReadOnly DirectoryProperty As DependencyProperty = DependencyProperty.Register("Directory", GetType(IO.DirectoryInfo), GetType(CampoSeleccionarArchivo))
    ''' <summary>
    ''' Defaults to True, so files from any folder are accepted unless a binding sets it False.
    ''' </summary>
    Public Shared ReadOnly AllowDiferentDirectoryProperty As DependencyProperty = DependencyProperty.Register("AllowDiferentDirectory", GetType(Boolean), GetType(CampoSeleccionarArchivo), New FrameworkPropertyMetadata(True))
    Public Shared ReadOnly AllowedExtensionsProperty As DependencyProperty = DependencyProperty.Register("AllowedExtensions", GetType(IEnumerable(Of Common.FileExtensions)), GetType(CampoSeleccionarArchivo))
    Public Shared ReadOnly UseRelativePathIfPossibleProperty As DependencyProperty = DependencyProperty.Register("UseRelativePathIfPossible", GetType(Boolean), GetType(CampoSeleccionarArchivo))
    ''' <summary>
    ''' Defaults to True and is passed straight to the dialog's CheckFileExists option.
    ''' </summary>
    Public Shared ReadOnly CheckIfFileExistsProperty As DependencyProperty = DependencyProperty.Register("CheckIfFileExists", GetType(Boolean), GetType(CampoSeleccionarArchivo), New FrameworkPropertyMetadata(True))

    Shared Sub New()
        ' For this type, the inherited display path is set to the value's FullName, so the full
        ' path is shown unless TextoDelValue returns something else; changes run through
        ' ValueChanged.
        TextBoxValue.DisplayMemberPathProperty.OverrideMetadata(GetType(CampoSeleccionarArchivo), New FrameworkPropertyMetadata("FullName", AddressOf ValueChanged))
    End Sub

    Sub New()
        ' The inherited button runs BuscarArchivo.
        Me.ButtonCommand = New Comando(AddressOf BuscarArchivo)
    End Sub

    Public Property Directory As IO.DirectoryInfo
        Get
            Return GetValue(DirectoryProperty)
        End Get
        Set(value As IO.DirectoryInfo)
            SetValue(DirectoryProperty, value)
        End Set
    End Property

    Public Property AllowDiferentDirectory As Boolean
        Get
            Return GetValue(AllowDiferentDirectoryProperty)
        End Get
        Set(value As Boolean)
            SetValue(AllowDiferentDirectoryProperty, value)
        End Set
    End Property

    Public Property AllowedExtensions As IEnumerable(Of Common.FileExtensions)
        Get
            Return GetValue(AllowedExtensionsProperty)
        End Get
        Set(value As IEnumerable(Of Common.FileExtensions))
            SetValue(AllowedExtensionsProperty, value)
        End Set
    End Property

    Public Property UseRelativePathIfPossible As Boolean
        Get
            Return GetValue(UseRelativePathIfPossibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(UseRelativePathIfPossibleProperty, value)
        End Set
    End Property

    Public Property CheckIfFileExists As Boolean
        Get
            Return GetValue(CheckIfFileExistsProperty)
        End Get
        Set(value As Boolean)
            SetValue(CheckIfFileExistsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns with the value unchanged when the dialog is cancelled, because the dialog then gives
    ''' Nothing.
    ''' </summary>
    Public Sub BuscarArchivo()
        Dim f = OpenFileDialog.SelectFile(New OpenFileDialogOptions With {
            .InitialDirectory = Directory,
            .IsMultiselect = False,
            .Extensions = AllowedExtensions,
            .CheckFileExists = CheckIfFileExists
        })
        If f IsNot Nothing Then
            If AllowDiferentDirectory = False AndAlso Directory IsNot Nothing Then
                ' An empty or rooted result means the file is not under Directory. For example,
                ' with Directory C:\Data, a pick of D:\x.txt is rejected.
                Dim d = Directory.RelativePathOrNothing(f)
                If d.IsNullOrEmpty OrElse IO.Path.IsPathRooted(d) Then
                    UserInteraction.Box(String.Format(ValmeZo.Language.Literals.TheFileMustBeInsideParameterBetweenQuotes, Directory.FullName))
                    ' The dialog reopens recursively until the user picks a file inside Directory
                    ' or cancels, and each retry adds a stack frame.
                    BuscarArchivo()
                    Exit Sub
                End If
            End If

            Value = f
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        MyBase.OnTextChanged(e)
        ' Every text change, whether typed or set from the value, rebuilds Value from the text.
        UpdateValueFromText()
    End Sub

    Protected Overridable Sub UpdateValueFromText()
        Dim archivo = GetCurrentFileInfo()
        ' The flag is raised only for this assignment, so the base class can tell that this value
        ' change came from the text.
        IsUpdatingValueFromText = True
        Value = archivo
        IsUpdatingValueFromText = False
    End Sub

    Protected Overrides Function TextoDelValue() As String
        ' Relative display needs all three conditions; otherwise the base text (FullName) is used.
        If UseRelativePathIfPossible AndAlso Directory IsNot Nothing AndAlso TypeOf Value Is IO.FileInfo Then
            Return Directory.RelativePath(CType(Value, IO.FileInfo))
        Else
            Return MyBase.TextoDelValue
        End If
    End Function

    ''' <summary>
    ''' Rooted text is used as is, and relative text is joined to Directory. Without a Directory, or
    ''' when the text is a malformed path that throws, the result is Nothing, so the value is
    ''' cleared.
    ''' </summary>
    Protected Overridable Function GetCurrentFileInfo() As IO.FileInfo
        Try
            If IO.Path.IsPathRooted(Text) Then
                Return New IO.FileInfo(Text)
            ElseIf Directory IsNot Nothing Then
                Return Directory.Combine(Text)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

End Class
End Namespace
