' Emits a CREATE OR ALTER TABLE statement for one table: a header line, then the column
' definitions joined with JoinCommaLines and passed through Tabulado, then a closing parenthesis
' line.
Imports System.Text

Public Class DeployCatalogTableAction
    Inherits DeployCatalogStepAction

    Private ReadOnly Table As CommonTable

    Sub New(ByVal table As CommonTable)
        Me.Table = table
    End Sub

    ''' <summary>
    ''' Each column becomes its name, then autoincrement for identity columns or its DataType
    ''' otherwise, then NOT NULL when the column is not nullable and PRIMARY KEY when it is in
    ''' PrimaryKeyColumns; a non-nullable identity key column ends with autoincrement NOT NULL
    ''' PRIMARY KEY.
    ''' </summary>
    Private Function ColumnCode(ByVal column As ICommonTableColumn) As String
        Dim isPrimary = Me.Table.PrimaryKeyColumns.Contains(column)

        Dim list As New List(Of String)
        Dim columnNameEncorchetadoSiToca = column.Name.EncorchetaSiToca
        list.Add(columnNameEncorchetadoSiToca)

        If column.IsIdentity Then
            list.Add("autoincrement")
        Else
            list.Add(column.DataType)
        End If

        If Not column.IsNullable Then
            list.Add("NOT NULL")
        End If

        If isPrimary Then
            list.Add("PRIMARY KEY")
        End If

        Return list.Join(" ")
    End Function

    Public Overrides Function RenreVoCode() As String
        Dim sb As New StringBuilder()

        Call sb.AppendLine(String.Format("CREATE OR ALTER TABLE {0}(", Me.Table.TableName))

        Dim columnsCode = Me.Table.TableColumns.Select(Function(c) CType(c, ICommonTableColumn)).Select(Function(c) Me.ColumnCode(c))

        Call sb.AppendLine(columnsCode.JoinCommaLines.Tabulado)
        Call sb.AppendLine(")")

        Return sb.ToString
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Deploy TABLE {0}", Me.Table.TableName)
    End Function


End Class
