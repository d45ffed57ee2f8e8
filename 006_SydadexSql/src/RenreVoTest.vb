' Base class for file-based tests: each test writes its result text to a file named after the
' calling member, inside a per-class output folder, and checks it with AssertIsEqual. The shared
' directories are resolved once: bin is found from the executing assembly's location, the project
' folder is its parent, and the output root lies in the git folder. An instance throws at
' construction when no git folder was found.
Imports Sydadex.Sql.My
Imports VBUtils.UnitTest

Public Class RenreVoTest

    Public Shared Property BinDirectory As System.IO.DirectoryInfo

    Public Shared ReadOnly Property ProjectDirectory As System.IO.DirectoryInfo

    Public Shared ReadOnly Property GitDirectory As System.IO.DirectoryInfo

    Public Shared ReadOnly Property TestOutputDirectory As System.IO.DirectoryInfo

    Public Shared ReadOnly Property SamplesDirectory As System.IO.DirectoryInfo

    Shared Sub New()
        BinDirectory = FindOutDirectory(Reflection.Assembly.GetExecutingAssembly.Location.ToFileInfo.Directory.DiskDirectoryInfo, "bin")
        _ProjectDirectory = BinDirectory.Parent
        _SamplesDirectory = ProjectDirectory.CombineDirectory("Ejemplos")
        _GitDirectory = BinDirectory.GitDirectory()
        ' The null-conditional leaves TestOutputDirectory as Nothing when no git folder exists,
        ' and the instance constructor then throws before using it.
        _TestOutputDirectory = GitDirectory?.CombineDirectory("out-tests")
    End Sub

    Public Sub New()
        If Me.GitDirectory Is Nothing Then Throw New NotExpectedException("No se ha localizado la carpeta GIT del proyecto")
        ' The path is out-tests, then the project folder name, then the test class name. GetType
        ' returns the runtime type, so each derived test class gets its own folder.
        Me._OutputDirectory = Me.TestOutputDirectory.CombineDirectory(ProjectDirectory.Name)
        Me._TestClassOutputDirectory = Me.OutputDirectory.CombineDirectory(Me.GetType.Name)
        Me.TempSydadexDirectory.CreateIfNotExists()
    End Sub

    Public ReadOnly Property OutputDirectory As System.IO.DirectoryInfo

    Public ReadOnly Property TestClassOutputDirectory As System.IO.DirectoryInfo

    Protected Friend Function AssertResultFile(extension As String, <Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing) As System.IO.FileInfo
        Dim name As String = propertyName & extension
        Return Me.TestClassOutputDirectory.Combine(name)
    End Function

    ''' <summary>
    ''' The accept argument defaults to False and is passed unchanged to AssertIsEqual.
    ''' </summary>
    Protected Friend Sub AssertResultHtml(text As String, Optional accept As Boolean = Nothing, <Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
        Dim f As System.IO.FileInfo = Me.AssertResultFile(".html", propertyName)
        ' The class folder may not exist on a first run, so it is created before comparing.
        f.Directory.CreateIfNotExists
        f.AssertIsEqual(text, accept)
    End Sub

    Protected Friend Sub AssertResult(text As String, Optional accept As Boolean = Nothing, <Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
        Dim f As System.IO.FileInfo = Me.AssertResultFile(".txt", propertyName)
        f.Directory.CreateIfNotExists
        f.AssertIsEqual(text, accept)
    End Sub

    Protected Friend Sub AssertResult(text As String, n As Integer, Optional accept As Boolean = Nothing, <Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
        ' For member Foo and n = 2, the name becomes "Foo (2).txt" before AssertResult adds its
        ' own extension.
        propertyName = $"{propertyName} ({n}).txt"
        Me.AssertResult(text, accept, propertyName)
    End Sub

    Protected Friend Function TempSydadexDirectory() As System.IO.DirectoryInfo
        Return Directories.TempDirectory.CombineDirectory("Tests RenreVo")
    End Function

End Class
