' Represents one discovered database server, built from a DataRow through the ItemInfo base;
' FullName gives the name shown for selection.
Imports System.Collections.Concurrent
Imports ValmeZo

Public Class ServersInfo
	Inherits Common.ItemInfo(Of ServersInfo.ViewServers)

	Enum ViewServers
		ServerName
		InstanceName
		IsClustered
		Version
	End Enum

	Public Property ServerName As String
	Public Property InstanceName As String
	Public Property IsClustered As String
	Public Property Version As String

	''' <summary>
	''' For example, server "db1" with instance "SQL1" gives "db1\SQL1"; with no instance it gives
	''' just "db1".
	''' </summary>
	Public ReadOnly Property FullName As String
		Get
			If InstanceName Is Nothing Then
				Return ServerName
			Else
				Return $"{ServerName}\{InstanceName}"
			End If
		End Get
	End Property

	Public Sub New(row As DataRow)
		MyBase.New(row)
	End Sub

	Public Shared Iterator Function TryGetAll() As IEnumerable(Of ServersInfo)
	End Function

End Class
