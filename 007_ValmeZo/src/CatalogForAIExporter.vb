' Serializes an IAICatalog into a JSON tree. ToString builds a root object with the catalog name
' and an Items array. ToJsonObject then walks each item recursively, so the nesting follows the
' catalog's item hierarchy.
Imports System.Text.Json.Nodes
Imports Sydadex.Sql

Public Class CatalogForAIExporter
    Public ReadOnly Property Catalog As IAICatalog

    Public Sub New(cat As IAICatalog)
        _Catalog = cat
    End Sub

    Private Function CreateJsonObject() As JsonObject
        Dim r As New JsonObject
        r("Name") = Catalog.Name

        Dim itemsArray As New JsonArray
        For Each item In Catalog.Items
            itemsArray.Add(ToJsonObject(item))
        Next

        r("Items") = itemsArray

        Return r
    End Function

    Private Shared Function ToJsonObject(item As IAIBusinessItem) As JsonObject
        Dim r As New JsonObject
        Dim bi = item.BusinessItem
        r("Name") = bi.Name

        ' UniqueName is written only when EsCarpeta is False. A node with no children gets no
        ' Items property at all, not an empty array.
        If Not item.BusinessItem.EsCarpeta Then
            r("UniqueName") = bi.UniqueName
        End If

        r("ItemType") = item.BusinessItem.BusinessItemType

        If Not item.Items.IsNullOrEmpty Then
            Dim ar As New JsonArray
            For Each s In item.Items
                ar.Add(ToJsonObject(s))
            Next

            r("Items") = ar
        End If

        Return r
    End Function

    Public Overrides Function ToString() As String
        Return CreateJsonObject.ToString
    End Function
End Class
