''' <summary>
''' A property bag with no logic: query text, column names, string-keyed selections, filter,
''' message, the integers inicio, final and total, jagged datos, and filas rows.
''' </summary>
Public Class JDataObjectCSpp
    Public Property query As String
    Public Property columns As List(Of String)
    Public Property selections As Dictionary(Of String, Object())
    Public Property filter As String


    Public Property message As String

    Public Property inicio As Integer

    Public Property final As Integer

    Public Property total As Integer

    Public Property datos As Object()()

    Public Property filas As List(Of SydadexFila)

End Class
