' Turns Text into a two-column table of a 1-based index and a value. It splits Text on Separator,
' trims each piece and drops the pieces left empty.
Imports Sydadex.Sql
''' <summary>
'''  Devuelve una tabla con los valores resultantes de dividir una coontexto   
''' </summary>
<Name("crono$split_to_table")>
Public Class SplitToTableCronoView
    Inherits DataTableCronoView
    Implements MiscCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.split_to_table"
    Public Const IndexColumnName As String = "index"
    Public Const ValueColumnName As String = "value"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

    ''' <summary>
    ''' Texto que se quiere dividir 
    ''' </summary>
    <Index(0)>
    Public Property Text As String

    ''' <summary>
    ''' Separador 
    ''' </summary>
    <Index(1)>
    Public Property Separator As String = ","

    Public Overrides Function Table() As DataTable
        Dim result As New DataTable()
        result.AddColumn(Of Integer)(IndexColumnName)
        result.AddColumn(Of String)(ValueColumnName)
        ' A null or empty Text yields both columns with no rows.
        If Text.IsNullOrEmpty() Then
            Return result
        End If
        ' Example: Text "a, ,b" with "," splits into "a", " " and "b". Trimming empties the middle
        ' piece, so the rows are (1,a) and (2,b). Indexes count kept pieces only.
        Dim t = Text.Split({Separator}, StringSplitOptions.None).Select(Function(v) v.Trim()).Where(Function(v) v <> "")
        Dim i = 0
        For Each item In t
            i = i + 1
            result.Rows.Add(i, item)
        Next
        Return result
    End Function
End Class
