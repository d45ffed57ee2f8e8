Imports System.Reflection
Imports Sydadex.Sql

''' <summary>
''' The statements a Database runs on the table of an entity type (beside Sql's DB.InsertSql/UpdateSql/DeleteSql):
''' the rows or the count of rows that a filter picks, and the CREATE OR ALTER TABLE that deploys the table.
''' </summary>
Public Module EntitiesSql

    ''' <summary>
    ''' SELECT of the rows of the entity type. The filter is a RenreVo condition (String), or an entity whose primary
    ''' key picks its row (its values go as variables); Nothing reads every row.
    ''' </summary>
    Public Function SelectRowsOf(entityType As Type, Optional filter As Object = Nothing) As EntitySql
        Return SelectOf(entityType, "*", filter)
    End Function

    Public Function SelectCountOf(entityType As Type, Optional filter As Object = Nothing) As EntitySql
        Return SelectOf(entityType, "COUNT(*)", filter)
    End Function

    Private Function SelectOf(entityType As Type, columns As String, filter As Object) As EntitySql
        Dim values As New List(Of Object)
        Dim where As String = Nothing
        If TypeOf filter Is String Then
            where = CStr(filter)
        ElseIf filter IsNot Nothing Then
            Dim keys = DB.PrimaryKeyColumnsOf(filter.GetType).ToList
            where = keys.Select(Function(k)
                                    values.Add(filter.GetType.GetProperty(k)?.GetValue(filter))
                                    Return $"{k.EncorchetaSiToca} = @{EntitySql.ParameterName(values.Count - 1)}"
                                End Function).ToList.JoinAND
        End If
        Dim sql = $"SELECT {columns} FROM {DB.TableNameOf(entityType)}"
        If Not String.IsNullOrWhiteSpace(where) Then sql &= $" WHERE {where}"
        Return New EntitySql(sql, values)
    End Function

    ''' <summary>
    ''' CREATE OR ALTER TABLE of the entity type, one column per line as DeployCatalogTableAction writes them: the
    ''' stored properties (the identity key as autoincrement), then the columns of each foreign key (the property's
    ''' name followed by each key column of the referenced entity, as DB.AddForeignKey names them).
    ''' </summary>
    Public Function CreateOrAlterTableOf(entityType As Type) As String
        Dim keys = DB.PrimaryKeyColumnsOf(entityType).ToList
        Dim auto = DB.AutoincrementPropertyOf(entityType)
        Dim declaring = If(DB.EntityTypeOf(entityType), entityType)
        Dim columns As New List(Of String)
        For Each p In DB.ColumnProperties(entityType)
            Dim isKey = keys.Contains(p.Name)
            Dim parts As New List(Of String) From {p.Name.EncorchetaSiToca}
            If auto IsNot Nothing AndAlso auto.Name = p.Name Then
                parts.Add("autoincrement")
            Else
                parts.Add(ColumnType(p, declaring))
            End If
            If isKey OrElse (p.PropertyType.IsValueType AndAlso Nullable.GetUnderlyingType(p.PropertyType) Is Nothing) Then parts.Add("NOT NULL")
            If isKey Then parts.Add("PRIMARY KEY")
            columns.Add(parts.Join(" "))
        Next
        For Each p In declaring.GetAllProperties.Where(Function(x) x.PropertyType.IsEntityType)
            Dim referenced = If(DB.EntityTypeOf(p.PropertyType), p.PropertyType)
            For Each k In DB.PrimaryKeyColumnsOf(p.PropertyType)
                Dim keyProperty = referenced.GetAllProperties.FirstOrDefault(Function(x) x.Name = k)
                columns.Add($"{(p.Name & k).EncorchetaSiToca} {ColumnType(keyProperty, referenced)}")
            Next
        Next
        Dim sb As New Text.StringBuilder
        sb.AppendLine($"CREATE OR ALTER TABLE {DB.TableNameOf(entityType)}(")
        sb.AppendLine(columns.JoinCommaLines.Tabulado)
        sb.AppendLine(")")
        Return sb.ToString
    End Function

    ''' <summary>The SQL type of the property; a text or binary one sized by its MaxLength (on the property as the
    ''' entity's interface declares it), else (max).</summary>
    Private Function ColumnType(p As PropertyInfo, declaring As Type) As String
        Dim declared = If(declaring.GetAllProperties.FirstOrDefault(Function(x) x.Name = p.Name), p)
        Dim typeName = p.PropertyType.SqlServerType
        If typeName.IsIn("nvarchar", "varbinary") Then
            Dim n = If(declared.MaxLength, p.MaxLength)
            typeName &= If(n.HasValue, $"({n.Value})", "(max)")
        End If
        Return typeName
    End Function

End Module
