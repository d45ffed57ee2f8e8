Imports System.IO

''' <summary>
''' Serialized on a single line.
''' </summary>
<SDL("FILE IDENTITY", SerializationModes.InOneLine)>
Public Class FileHash
	''' <summary>
	''' Path en relación al directorio base
	''' </summary>
	''' <returns></returns>
	Public Property Name As String
	''' <summary>
	''' Hash en MD5 del fichero
	''' </summary>
	''' <returns></returns>
	Public Property Hash As String
	''' <summary>
	''' Longitud del fichero
	''' </summary>
	''' <returns></returns>
	Public Property Size As Long
	''' <summary>
	''' Version del fichero
	''' </summary>
	''' <returns></returns>
	Public Property Version As String

	Public Sub New()
	End Sub
	''' <summary>
	''' Name is the file's path relative to base. Size is the length in bytes. Hash comes from
	''' Md5Hash and Version from FileVersion.
	''' </summary>
	Public Sub New(ByVal base As DirectoryInfo, ByVal file As FileInfo)
		Me.Name = base.RelativePath(file)
		Me.Hash = file.Md5Hash
		Me.Size = file.Length
		Me.Version = file.FileVersion
	End Sub
End Class
