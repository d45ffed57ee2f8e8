' Wraps one SQL file of a project for display and classifies it once, in the constructor. The
' constructor reads the file through the project, applies the project's active replacements,
' splits the text into statements and records whether every statement is an IVirtualStatement. Any
' exception from that chain is stored rather than thrown. Icon and Foreground are recomputed from
' this stored state on every read.
Imports System.IO
Imports ValmeZo.Model
Imports System.Windows.Media

Namespace Sydadex.Etl.View
Public Class DeclarationViewModel
  Inherits NotifyPropertyChanged


    ''' <summary>
    ''' The order of checks sets precedence: an encrypted file shows the lock even if it also
    ''' failed, and an error outranks the warning.
    ''' </summary>
    Public ReadOnly Property Icon As ImageSource
    Get
      If File.IsEncrypted Then Return Wpf.Recursos.BitmapImage("/Resources/img/16x16/lock.png")
      If HasErrors Then Return Wpf.Recursos.BitmapImage("/Resources/img/16x16/error.png")
      If Not HasOnlyDeclarations Then Return Wpf.Recursos.BitmapImage("/Resources/img/16x16/warning.png")
      Return Wpf.Recursos.BitmapImage("/Resources/img/16x16/document_gear.png")
    End Get
    End Property

    Public ReadOnly Property Foreground As Brush
    Get
      ' Red covers both a failure and a file with other statements; only the icon tells them
      ' apart.
      Return If(HasErrors OrElse Not HasOnlyDeclarations, Brushes.Red, Brushes.Black)
    End Get
    End Property


    Public ReadOnly Property RelativePath As String
    Public ReadOnly Property File As FileInfo
    Public ReadOnly Property HasErrors As Boolean
      Get
        ' True exactly when the constructor caught an exception.
        Return Exception IsNot Nothing
      End Get
    End Property

    Public ReadOnly Property HasOnlyDeclarations As Boolean
    Public ReadOnly Property Exception As Exception
    Public ReadOnly Property Project As Proyecto

    Public Sub New(relativePath As String, p As Proyecto)
      ' The relative path is resolved against the project's Carpeta, and the FileInfo overload
      ' then recomputes RelativePath from that file.
      Me.New(p.Carpeta.Combine(relativePath), p)
    End Sub

    Public Sub New(file As FileInfo, p As Proyecto)
      Me.File = file
      Project = p
      RelativePath = Me.Project.Carpeta.RelativePath(file)

      'vamos a revisar si la consulta solo tiene declaraciones
      _HasOnlyDeclarations = True
      Try
        Dim t = Project.ReadSqlFile(file.ToFileLocation).ApplyReplacements(Project.ActiveReplacements).ToStatements(Nothing)
        ' All returns True on an empty sequence, so a file that yields no statements counts as
        ' declarations only.
        _HasOnlyDeclarations = t.All(Function(stm) TypeOf stm Is IVirtualStatement)
      Catch ex As Exception
        _Exception = ex
      End Try
    End Sub

  End Class
End Namespace
