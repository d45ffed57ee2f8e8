''' <summary>
''' Holds a name and value and renders them as a select-list item. A missing value is written as
''' NULL, and a string is quoted with its inner quotes doubled. Name is appended as an alias only
''' for the first row.
''' </summary>
Class InformationItem
    Property Name As String
    Property Value As Object
    Public Sub New(name As String, value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
    Public Function ToSql(esPrimeraFile As Boolean) As String
        Dim valor = "NULL"
        If Me.Value IsNot Nothing Then
            valor = Me.Value.ToString
            If TypeOf Me.Value Is String Then
                valor = $"'{valor.Replace("'", "''")}'"
            End If
        End If
        If esPrimeraFile Then
            Return $"{valor} {Me.Name}"
        End If

        Return valor
    End Function
End Class
