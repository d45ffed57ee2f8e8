' Builds the SQL that materializes a query into a table. SentenciasMaterializacion yields the
' statements lazily in a fixed order: a DROP TABLE IF EXISTS when an explicit materialization name
' is set, a SELECT INTO the target, and, unless the query is a remote QueryTable, a unique index
' over its unique-constraint columns. SqlMaterializacion joins them with blank lines.
' MaterializedName provides the target, and the index reuses it so both statements refer to the
' same table.
Imports System.Runtime.CompilerServices

Module ExtensionesDeConsultaMeterializada

    <Extension>
    Friend Function Materialize(consulta As IConsultaMaterializada) As Boolean

        ' The other members here dereference AliasName, so they expect this check to hold.
        Return consulta.AliasName IsNot Nothing AndAlso consulta.AliasName.MaterializeInto IsNot Nothing

    End Function

    <Extension>
    Friend Function SqlMaterializacion(consulta As IConsultaMaterializada, config As Config) As String

        Return String.Join(vbCrLf & vbCrLf, SentenciasMaterializacion(consulta, config))

    End Function

    <Extension>
    Private Function NombreConstraint(consulta As IConsultaMaterializada) As String

        ' The five hash characters come from this query's own RenreVo code, so two queries
        ' sharing an alias get different index names.
        Return "unique_index_tmp_" & consulta.AliasName.Name & "__" & CType(consulta, ScriptNode).CodeRenreVo.Md5Hash.Left(5)

    End Function

    <Extension>
    Public Function MaterializedName(consulta As IConsultaMaterializada) As String

        Dim sqlParaElHash As ScriptNode = consulta

        ' For an ETL statement that has a load statement, only the load statement is hashed, so
        ' the generated name depends on it alone.
        If TypeOf sqlParaElHash Is EtlStatement Then

            Dim loadStm = CType(sqlParaElHash, EtlStatement).LoadStm

            If loadStm IsNot Nothing Then

                sqlParaElHash = loadStm

            End If

        End If

        If consulta.MaterializationName Is Nothing Then

            Dim prefijo As String = consulta.AliasName.Name.Replace(" ", "_")
            ' Spaces become underscores and five hash characters follow, so the alias "Ventas Mes"
            ' gives "#Ventas_Mes__" followed by those characters.
            Return String.Format("#{0}__{1}", prefijo, sqlParaElHash.Md5Hash.Left(5))

        End If

        Return consulta.MaterializationName.FullName

    End Function

    <Extension>
    Friend Iterator Function SentenciasMaterializacion(consulta As IConsultaMaterializada, config As Config) As IEnumerable(Of SqlString)

        Dim sb As New Text.StringBuilder

        sb.AppendLine($"-- Materialized query: {consulta.AliasName.Name.EncorchetaSiToca}")

        'vaciando'

        If consulta.MaterializationName IsNot Nothing Then

            Dim dep As New DropTable(consulta.MaterializationName, CreateModifiers.IfExists)

            sb.Append(CStr(dep.Code(config)))

            Yield sb.ToString

            ' A new builder keeps the header comment and the drop statement apart from the SELECT
            ' INTO that follows.
            sb = New Text.StringBuilder

        End If

        'construyendo'

        sb.AppendLine(consulta.SentenciaMaterializada(config).SentenciaSelectInto(consulta.MaterializedName, config))

        Yield sb.ToString

        'esta condicion me la inventé de repente.

        If TypeOf consulta Is QueryTable AndAlso CType(consulta, QueryTable).IsRemoteTable Then Exit Function

        Dim primaryKeysColumnNames = consulta.UniqueConstraintColumns(config)?.ToList

        If primaryKeysColumnNames IsNot Nothing AndAlso primaryKeysColumnNames.Count > 0 Then

            Dim names As String = String.Join(",", primaryKeysColumnNames)

            Dim uniqueConstraint As String = $"CREATE UNIQUE INDEX {NombreConstraint(consulta)} ON {MaterializedName(consulta)} ({names})"

            Yield uniqueConstraint

        End If


    End Function


End Module
