''' <summary>
''' Renders a MATERIALIZE clause. Without a table name, it is the bare keyword. With one, it becomes
''' MATERIALIZE INTO followed by the table's own code. The parameterless constructor leaves
''' TableName as Nothing.
''' </summary>
Public Class Materialize
    Inherits ScriptNode

    Friend ReadOnly Property TableName As TableName

    Public Sub New()
    End Sub

    Friend Sub New(table As TableName)
        TableName = table
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If Me.TableName Is Nothing Then
            Return "MATERIALIZE"
        End If

        Return $"MATERIALIZE INTO {Me.TableName.Code(config)}"
    End Function

End Class
