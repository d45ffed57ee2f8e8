' FileInfo extension helpers that identify files by their Sql, Job and etlproj extensions, and
' that create a missing file from a template.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO
Public Module ExtensionesDeFileInfo
	<Runtime.CompilerServices.Extension>
	Public Function EsSql(file As FileInfo) As Boolean
		Return file.Is(FileExtensions.Sql)
	End Function
	<Runtime.CompilerServices.Extension>
	Public Function EsJob(file As FileInfo) As Boolean
		Return file.Is(FileExtensions.Job)
	End Function
	<Runtime.CompilerServices.Extension>
	Public Function EsEtlFile(file As FileInfo) As Boolean
		Return file.Is(FileExtensions.etlproj)
	End Function
	<Runtime.CompilerServices.Extension>
	Public Sub CreateIfNotExists(fi As FileInfo, template As FileInfo)
		' The template's @@TABLENAME placeholder is replaced with the new file's name without its
		' extension; for example, Customers.sql gets Customers.
		ValmeZo.ExtensionesDeFileInfo.CreateIfNotExists(fi, template.ReadAllText, { New Replacement("@@TABLENAME", fi.NameWithoutExtension)})
	End Sub

End Module
