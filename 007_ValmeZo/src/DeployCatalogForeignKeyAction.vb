''' <summary>
''' Adds one foreign-key constraint to a table by joining clauses with spaces, appending ON DELETE
''' only when the key has a delete rule.
''' </summary>
Public Class DeployCatalogForeignKeyAction
    Inherits DeployCatalogStepAction

    Private ReadOnly Table As ICommonTable
    Private ReadOnly ForeignKey As ForeignKey

    Public Sub New(ByVal table As ICommonTable, ByVal fk As IForeignKey)
        Me.Table = table
        ' CType throws InvalidCastException if the key is any IForeignKey implementation other
        ' than ForeignKey.
        Me.ForeignKey = CType(fk, ForeignKey)
    End Sub

    Public Overrides Function RenreVoCode() As String
        Dim colNames = Me.ForeignKey.ColumnNames.JoinComma
        Dim refColNames = Me.ForeignKey.ReferencedColumnNames.JoinComma

        Dim parts As New List(Of String)
        parts.Add(String.Format("ALTER TABLE {0}", Me.Table.TableName))
        parts.Add(String.Format("ADD IF NOT EXISTS CONSTRAINT {0}", Me.ForeignKey.Name.AddBrackets))

        ' The FOREIGN KEY clause is left out when both column lists join to the same text; for
        ' example, CustomerId referencing Customers(CustomerId) yields ... REFERENCES
        ' Customers(CustomerId) with no FOREIGN KEY clause.
        If colNames <> refColNames Then
            parts.Add(String.Format("FOREIGN KEY ({0})", colNames))
        End If

        parts.Add(String.Format("REFERENCES {0}({1})", Me.ForeignKey.ReferencedTableName, refColNames))

        If Me.ForeignKey.HasDeleteRule Then
            parts.Add(String.Format("ON DELETE {0}", Me.ForeignKey.DeleteRule))
        End If

        Return parts.Join(" ")
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Deploy FOREIGN KEY {0}", Me.ForeignKey.Name.AddBrackets)
    End Function

End Class
