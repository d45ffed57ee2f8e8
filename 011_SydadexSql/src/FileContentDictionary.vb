Imports System.IO
Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Permite acceder al contenido de un fichero de forma rápida. Si no cambia el fichero se accede por caché 
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class FileContentDictionary(Of T)
	''' <summary>
	''' Keyed by full path, so different FileInfo objects for the same file share one entry.
	''' </summary>
	Private ReadOnly Dic As New ConcurrentDictionary(Of String, MemorizedFile(Of T))

	Public Function ContainsKey(ByVal key As FileInfo) As Boolean
		Return Dic.ContainsKey(key.FullName)
	End Function
	''' <summary>
	''' Recupera el contenido del fichero de forma rápida. Si su LastWriteTime y su longitud son los mismos que la última vez que se leyó entonces se accede a la copia en caché, de lo contrario se vuelve a leer usando action y se actualiza la caché
	''' </summary>
	''' <param name="key"></param>
	''' <param name="action">Acción que se invoca para volver a cargar el fichero en la caché</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetOrAdd(ByVal key As FileInfo, ByVal action As Func(Of T), Optional expires As TimeSpan? = Nothing) As T
		' This counts every call, hits and rereads alike. Hits are this count minus
		' FilesRereadedCount.
		Interlocked.Increment(FilesReadedFastCount)
		If Dic.ContainsKey(key.FullName) Then
			Dim mem = Dic(key.FullName)
			' With expires, an entry older than expires is reread even if the file is
			' unchanged. Without it, only length and write time decide.
			If (Not expires.HasValue OrElse Date.Now < mem.MemorizedTime + expires.Value) Then
				If mem.IsEqual(key) Then
					If expires.HasValue Then SessionInformation.Add(String.Format("Fichero recordado: {0}", key))
					Return mem.Content
				End If
			End If
		End If
		Interlocked.Increment(FilesRereadedCount)
		Dim value As T = action.Invoke()
		' Refreshed after the reload, so the stored length and time describe the file as it is
		' then. If the file is gone, nothing is cached but value is still returned.
		key.Refresh()
		If key.Exists Then
			Dim mem As New MemorizedFile(Of T)(key, value)
			If expires.HasValue Then
				mem.Expiration = Date.Now + expires.Value
			End If
			' Replaces any existing entry. Concurrent misses may both reread, and the last one
			' stored wins.
			Dic.AddOrUpdate(key.FullName, mem, Function() mem)
		End If
		Return value
	End Function
	Public Sub Clear()
		Dic.Clear()
	End Sub

	Private Class MemorizedFile(Of T1)
		Public Property Length As Long
		Public Property LastWriteTime As Date
		Public Property Content As T1
		Public Property MemorizedTime As Date

		Public Sub New(ByVal file As FileInfo, value As T1)
			Me.Length = file.Length
			Me.LastWriteTime = file.LastWriteTime
			Me.Content = value
			Me.MemorizedTime = Date.Now
		End Sub
		Public Function IsEqual(ByVal file As FileInfo) As Boolean
			file.Refresh()
			' A file with the same length and write time counts as unchanged, even if its
			' content differs.
			Return file.Length = Me.Length AndAlso file.LastWriteTime = Me.LastWriteTime
		End Function

		Public Property Expiration As Date
	End Class
End Class
