Imports System.Collections.Generic

Class ColumnName
    Inherits ParameterNode
    ' TieneMarcaBK: IdentifierValue's (its constructor reads the "#" mark); a field of the same name here hid it (always False).
    ''' <summary>
    ''' The remote table the column is read from, set when the query has remote joins.
    ''' </summary>
    Friend Property RemoteTable As QueryTable
    Sub New(name As String)
        MyBase.New(name)
    End Sub

    ''' <summary>
    ''' The column part of the name, without brackets.
    ''' </summary>
    Friend ReadOnly Property OnlyColumnName As String
        Get
            Return Partes.Last.SinCorchetes
        End Get
    End Property

    ''' <summary>
    ''' The table part of a qualified name, without brackets, or Nothing.
    ''' </summary>
    Friend ReadOnly Property OnlyTableName As String
        Get
            Dim p = Partes.ToList
            If p.Count < 2 Then Return Nothing
            Return String.Join(".", p.Take(p.Count - 1).Select(Function(x) x.SinCorchetes))
        End Get
    End Property

    ''' <summary>
    ''' The name the column takes in the query sent to a remote server: table_column, so that
    ''' columns of the same name in two tables stay apart.
    ''' </summary>
    Friend ReadOnly Property RemoteAlias As String
        Get
            Return If(OnlyTableName Is Nothing, OnlyColumnName, $"{OnlyTableName}_{OnlyColumnName}")
        End Get
    End Property

    ''' <summary>
    ''' The column as written in SQL; in a remote query, as the remote server names it (table.column).
    ''' </summary>
    Friend Function SqlCode(remote As Boolean, config As Config) As String
        If remote Then Return FullName.EncorchetaConsiderandoPuntos(config.Dialect)
        Return Code(config)
    End Function

    ''' <summary>
    ''' The table part of a qualified name (table.column), or Nothing.
    ''' </summary>
    Friend ReadOnly Property TableName As TableName
        Get
            Dim p = Partes.ToList
            If p.Count < 2 Then Return Nothing
            Return New TableName(String.Join(".", p.Take(p.Count - 1)))
        End Get
    End Property

    ''' <summary>
    ''' T-SQL that drops the default constraint of the column, whatever name the server gave it.
    ''' </summary>
    Friend Function DropDefaultConstraintCode(config As Config) As String
        Dim tabla = If(TableName, AscendienteTipo(Of AlterTableStatement)?.TableName)
        Dim t = tabla.Code(config).SQL
        Return $"DECLARE @df sysname = (SELECT d.name FROM sys.default_constraints d WHERE d.parent_object_id = OBJECT_ID('{t}') AND d.parent_column_id = COLUMNPROPERTY(OBJECT_ID('{t}'), '{OnlyColumnName}', 'ColumnId'));{vbCrLf}IF @df IS NOT NULL EXEC('ALTER TABLE {t} DROP CONSTRAINT [' + @df + ']')"
    End Function

    ''' <summary>
    ''' The name of the column's default constraint: the one its table gives it, Nothing without a table.
    ''' </summary>
    Friend ReadOnly Property DefaultConstraintName As String
        Get
            Dim tabla = If(TableName, AscendienteTipo(Of CreateTable)?.TableName)
            If tabla Is Nothing Then Return Nothing
            Return $"DEFAULT {tabla.FullNameWithoutBrackets}({OnlyColumnName})"
        End Get
    End Property
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        ' As a value in an expression (<value> ::= <ColumnName>) the name is an identifier: IdentifierValue
        ' resolves it (table fields, columns of the select by alias, business objects, variables, renames).
        ' Written here only as a name, "Sold / Lines" stayed alias text inside the select that defines them.
        If TypeOf Padre Is ExpressionUnary Then
            If Me.TieneMarcaBK AndAlso config.OutputType = CodeType.RenreVo Then Return "#" & MyBase.Code(config).SQL
            Return MyBase.Code(config)
        End If
        Dim l As New List(Of String)
        ' RenreVo writes the BK mark as a "#" glued to the name (that is how IdentifierValue reads it back).
        If Me.TieneMarcaBK AndAlso config.OutputType = CodeType.RenreVo Then Return "#" & FullName
        ' The dialect's BK keyword goes before the name, separated by a space.
        If Me.TieneMarcaBK AndAlso config.Dialect.UniqueBkKeywordInName <> "" Then l.Add(config.Dialect.UniqueBkKeywordInName)
        ' FullName holds SQL Server brackets; each part is quoted again the dialect's way.
        l.Add(FullName.EncorchetaConsiderandoPuntos(config.ActualDialect))
        Return l.JoinSpace()
    End Function
    Friend Overrides Function Equals(ByVal columnName2 As ParameterNode) As Boolean
        Dim cp As ColumnName = TryCast(columnName2, ColumnName)
        ' Equal only when both the full name and the BK flag match. Any other node type
        ' compares unequal.
        Return cp IsNot Nothing AndAlso cp.FullName = FullName AndAlso cp.TieneMarcaBK = TieneMarcaBK
    End Function
End Class
