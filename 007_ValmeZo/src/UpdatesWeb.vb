' Downloads JSON release metadata from the update server and deserialises it. Every lookup builds
' a relative path under Uris.UpdateBase and goes through GetFromWeb, which returns Nothing on any
' failure instead of throwing. Product enums are turned into path segments by their names.
Imports Sydadex.Sql

Public MustInherit Class UpdatesWeb
	Implements IStatic

	Protected Sub New()
	End Sub

	Public Shared Function GetLastReleaseItem(ByVal releaseName As String) As ReleaseItem
		' The path is "<release>/last.json". For example, "Foo" becomes "Foo/last.json".
		Return GetFromWeb(Of ReleaseItem)(String.Format("{0}/{1}", releaseName, "last.json"))
	End Function

	Public Shared Function GetLastReleaseItem(ByVal product As SydadexProducts) As ReleaseItem
		Return GetLastReleaseItem(product.ToString)
	End Function

	Public Shared Function SydadexServerHistory() As IEnumerable(Of ReleaseItem)
		Return GetHistory(SydadexProducts.SydadexServer)
	End Function

	Public Shared Function GetHistory(ByVal product As SydadexProducts) As IEnumerable(Of ReleaseItem)
		Return GetHistory(product.ToString)
	End Function

	Public Shared Function GetHistory(ByVal product As String) As IEnumerable(Of ReleaseItem)
		Return GetFromWeb(Of IEnumerable(Of ReleaseItem))(String.Format("{0}/{1}", product, "history.json"))
	End Function

	Public Shared Function GetAllProducts() As IEnumerable(Of AuditProduct)
		' These release names are dropped from the product list, compared without regard to case.
		Dim productsToRemove = {"Markpad"}
		Return GetFromWeb(Of IEnumerable(Of AuditProduct))("last.json").Where(Function(p) productsToRemove.ContainsInsensitive(p.ReleaseName) = False)
	End Function

	Public Shared Function GetFromWeb(Of T)(ByVal path As String) As T
		Try
			' A random 16-character query string makes each request URL unique, so a cached copy
			' is not returned.
			Dim download = Uris.UpdateBase.CombineUrl(String.Format("{0}?{1}", path, Maths.RandomPassword(16))).DownloadString
			Dim jsonString = download.JsonDeserialize(Of T)()
			Return jsonString
		Catch ex As Exception
			Return Nothing
		End Try
	End Function
End Class
