' Builds a serializable tree describing a business item for the web client: its name, guid, an
' icon file chosen from the item's kind, its children converted recursively, and a JSON address
' for its list of values. Children receive the same catalog so that each of them can derive its
' own address.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

<SDL("BUSINESS ITEM WEB", SerializationModes.OneLineValuesWithDelimiter)>
Public Class BusinessItemWeb
    Public Property Name As String
    Public Property Guid As String
    Public Property Icon As String
    Public Property Uri As Uri
    <DontSerializeInOneLine>
    Public Property Items As IEnumerable(Of BusinessItemWeb)

    Sub New()
    End Sub

    Sub New(bi As ICommonBusinessItem, cat As CatalogWeb)
        Name = bi.Name
        Guid = bi.Guid
        Icon = IconName(bi)
        ' Recursion covers the whole subtree; the catalog is passed down unchanged to every level.
        Items = bi.Items.Select(Function(i) New BusinessItemWeb(i, cat)).ToList.NullIfEmpty
        ' The URI is set only for dimensions that have a list of values, and only when the catalog
        ' has a URI; otherwise it stays Nothing.
        If bi.EsDimension AndAlso bi.HasListOfValue AndAlso cat.Uri IsNot Nothing Then
            Me.Uri = cat.Uri.DirectoryUri.CombineUrl(bi.Guid & ".json")
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: folder, then filter, then indicator. An item flagged as both
    ''' folder and filter therefore gets folder.png, and ObjectNature is consulted only for
    ''' indicators.
    ''' </summary>
    Private Function IconName(obj As ICommonBusinessItem) As String

        Dim nature As ObjectNature = obj.ObjectNature
        If obj.EsCarpeta Then
            Return "folder.png"

        ElseIf obj.EsFiltro Then
            Return "funnel.png"

        ElseIf obj.EsIndicador Then

            Select Case nature
                Case ObjectNature.NumericItem : Return "indicator_number.png"
                Case ObjectNature.DateItem : Return "indicator_date.png"
                Case ObjectNature.InfoItem : Return "indicator_information.png"
                Case ObjectNature.SecondaryItem : Return "bullet_ball_red_opacity.png"
                Case ObjectNature.ObsoleteItem : Return "forbidden.png"
                Case Else : Return "bullet_ball_red.png"
            End Select

        Else
            Return "bullet_ball_blue.png"
        End If

    End Function

End Class
