Imports Crono.Csv

'---------------------------------------------
' ETL
'---------------------------------------------
Partial Public Class CronoEngine
    Private Function ExecuteAppendToTable(queryData As CronoQuery, template As ETLQuery) As DataTable
        Dim queries As List(Of String) = New List(Of String)

        ' Wich table to address to
        Dim nombreTabla As String
        ' A blank or whitespace-only alias falls back to the default name "Tabla".
        If String.IsNullOrWhiteSpace(template.TargetTableAlias) Then
            nombreTabla = "Tabla"
        Else
            nombreTabla = template.TargetTableAlias
        End If

        ' Append query data to a temp table
        Dim nuevaTabla = AppendDataTables(queryData.Tables(0))

        ' Create the code for adding columns
        Dim columnQueries = AddMissingColumnsCode(template, nuevaTabla)
        ' The column statements come before CopiarDesde, so the columns are added before the copy.
        queries.AddRange(columnQueries)

        ' Make import
        queries.Add(String.Format("({0}).CopiarDesde({1})", template.TargetTableName, nombreTabla))

        ' Execute
        Dim query = String.Join("." + vbCrLf, queries)
        ' The statements are joined with "." and a line break into one chained expression, so
        ' their order is the order they run in.
        Dim result = Me.Scripting.Eval(query, nuevaTabla)

        ' A script result that is not a DataTable makes CType throw InvalidCastException; Nothing
        ' is returned as Nothing.
        Return CType(result, DataTable)
    End Function

    Private Shared Function CombineTablesCode(inputTable As DataTable, template As ETLQuery) As String
        ' Intermediate import function, this function is used because csv import functions can accept many
        ' variables, alias that we do not want to bother with every time we call csv functions.
        ' Instead, we create local variables, Imported# and Query#, and we store the user queries there.

        Dim importVariableName = "Imported" + ScriptFunctions.SafeHash()
        ' Both variables get a SafeHash suffix, so repeated calls can declare their own names.
        Dim queryVariableName = "Query" + ScriptFunctions.SafeHash()

        Dim statements As New List(Of String)
        statements.Add(String.Format("{0} = {1}", importVariableName, template.ImportQuery()))
        statements.Add(String.Format("{0} = {1}", queryVariableName, template.SelectExpression.ToString()))

        ' Append the imported table temporary table
        If template.SourceTableName IsNot Nothing Then

            ' Wich table to address to
            Dim nombreTabla As String
            If String.IsNullOrWhiteSpace(template.SourceTableAlias) Then
                nombreTabla = "Tabla"
            Else
                nombreTabla = template.SourceTableAlias
            End If

            ' With a source table, Append is emitted before Import; without one, only Import is
            ' emitted.
            statements.Add(String.Format("Append({0}, {1})", importVariableName, nombreTabla))
            statements.Add(String.Format("Import({0}, {1})", importVariableName, queryVariableName))
        Else
            statements.Add(String.Format("Import({0}, {1})", importVariableName, queryVariableName))
        End If

        ' The bare import variable is the last statement of the script.
        statements.Add(importVariableName)
        ' Example result: "ImportedH = <import>; QueryH = <select>; Import(ImportedH, QueryH);
        ' ImportedH".
        Dim result = String.Join("; ", statements)
        Return result
    End Function


End Class
