''' <summary>
''' Represents one column of a create table script: either a typed column with data type, collation
''' and constraint list, or a computed column that holds only an expression. Column facts such as
''' primary key, uniqueness, clustering, nullability and foreign key are worked out on demand from
''' the constraint list. For the primary key, a table-level key found on the enclosing
''' CreateColumnList ancestor also counts. Script text is built by DefinicionMinima (name plus type
''' and collation), and CodeEnCreateTable and Code add constraints, IDENTITY and NOT NULL according
''' to the config's output type. Information yields the column's attributes under
''' INFORMATION_SCHEMA.COLUMNS names, taking table details from the enclosing CreateTable.
''' </summary>
Friend Class ColumnDefinition
    Inherits ScriptNode
    Implements InformationNode
    Implements ICreateColumn, IColumn

    Friend ColumnName As ColumnName
    Friend DataType As DataType
    Friend Collation As Collation
    Friend ConstraintList As ConstraintList
    ''' <summary>
    ''' Set only by the expression constructor. When present, the column is treated as computed and
    ''' is written as "name AS expression".
    ''' </summary>
    Private ReadOnly Computed As Expression

    ''' <summary>
    ''' Aquí puede haber un default, pero sólo en el caso del flavour Sql
    ''' </summary>
    Public Function [DefaultConstraint]() As DefaultConstraint
        ' Nothing when there is no constraint list or the list holds no default.
        Return If(Me.ConstraintList IsNot Nothing AndAlso Me.ConstraintList.DefaultConstraint IsNot Nothing, Me.ConstraintList.DefaultConstraint, Nothing)
    End Function

    Public Function DefaultValue() As String Implements IColumn.DefaultValue
        ' Nothing when the column has no default. Otherwise the default's Valor text passes
        ' through NullIfEmpty.
        Return (Me.[DefaultConstraint]()?.Valor).NullIfEmpty
    End Function

    ''' <summary>
    ''' RenreVo
    ''' </summary>
    Public Function IsPK() As Boolean Implements IColumn.IsPK
        ' A primary key either comes from this column's own constraint or from a table-level
        ' primary key on the enclosing CreateColumnList that names this column. A Nothing from the
        ' null-conditional chain is treated as False by If.
        If Me.PrimaryKeyConstraint IsNot Nothing Then Return True
        If Me.CreateColumns?.TableConstraintPrimaryKey?.ContainsColumnName(Me.ColumnName) Then
            Return True
        End If
        Return False
    End Function

    Private Function CreateColumns() As CreateColumnList
        Return Me.AscendienteTipo(Of CreateColumnList)()
    End Function

    Friend Function UniqueConstraint() As UniqueConstraint
        ' SingleOrDefaultOfType expects at most one unique-type constraint. The three wrappers
        ' below sort it into unique, non-unique or primary key.
        Return Me.columnConstraints.SingleOrDefaultOfType(Of UniqueConstraint)()
    End Function

    Friend Function UniqueUniqueConstraint() As UniqueConstraint
        ' A missing constraint makes the condition Nothing, which If treats as false, so the
        ' result is Nothing.
        Return If(Me.UniqueConstraint?.IsUnique, Me.UniqueConstraint, Nothing)
    End Function

    Friend Function NonUniqueConstraint() As UniqueConstraint
        Return If(Me.UniqueConstraint?.IsNonUnique, Me.UniqueConstraint, Nothing)
    End Function

    Friend Function PrimaryKeyConstraint() As UniqueConstraint
        Return If(Me.UniqueConstraint?.IsPrimaryKey(), Me.UniqueConstraint, Nothing)
    End Function

    Public Function IsUnique() As Boolean Implements IColumn.IsUnique
        Return Me.UniqueUniqueConstraint IsNot Nothing
    End Function

    Public Function IsNonUnique() As Boolean Implements IColumn.IsNonUnique
        Return Me.NonUniqueConstraint IsNot Nothing
    End Function

    ''' <summary>
    ''' es clustered si la PK está marcada clustered o si hay un índice clustered
    ''' </summary>
    Public Function IsClustered() As Boolean Implements IColumn.IsClustered
        If Me.IsPK Then
            ' For a primary key, any ClusteredType other than NonClustered counts as clustered, so
            ' a key with no clustering mark is reported as clustered.
            Return Me.PrimaryKeyConstraint.ClusteredType <> ClusteredType.NonClustered
        End If
        ' Otherwise the unique constraint decides, and having no constraint gives False through
        ' ByDefaultFalse.
        Return (Me.UniqueConstraint?.IsClustered()).ByDefaultFalse
    End Function

    Public Function IsFK() As Boolean Implements IColumn.IsFK
        Return Me.ForeignKey IsNot Nothing
    End Function

    ''' <summary>
    ''' "NO" para los PK, los BK, y las columnas que son señaladas con un NOT NULL en su definición,
    ''' "YES" para el resto
    ''' </summary>
    Public Function IsNotNull() As Boolean Implements IColumn.IsNotNull
        ' The checks run in order: primary key first, then an explicit NULL/NOT NULL constraint,
        ' then the BK mark. An explicit "NULL" therefore overrides a BK mark but not a primary
        ' key.
        If Me.IsPK Then Return True
        If Me.NullNotNullConstraint IsNot Nothing Then Return Me.NullNotNullConstraint.IsNotNull
        If Me.ColumnName?.TieneMarcaBK Then Return True ' No sé si esto tiene sentido... Está nullable porque hay que buscar en varios lados, 
        Return False
    End Function

    ''' <summary>
    ''' create table...
    ''' </summary>
    Public Sub New(expr As Expression)
        ' Computed column: DataType, Collation and ConstraintList stay Nothing, so
        ' DataTypeAndCollate returns "" and IsNotNull depends only on the name's BK mark.
        Me.Computed = expr
    End Sub

    ''' <summary>
    ''' create table...
    ''' </summary>
    Public Sub New(dataType As DataType, collation As Collation, constraintList As ConstraintList)
        Me.DataType = dataType
        Me.Collation = collation
        Me.ConstraintList = constraintList
    End Sub

    Public Function ColumnDataType() As String Implements IColumn.ColumnDataType
        Dim notNull = If(Me.IsNotNull(), "NOT NULL", "NULL")
        ' Uses a new default Config rather than the caller's. Trim drops the leading space when
        ' there is no type text, so a computed column gives just "NULL" or "NOT NULL".
        Return String.Format("{0} {1}", Me.DataTypeAndCollate(New Config), notNull).Trim
    End Function

    Public Function DefinicionCampo(config As Config, incluirNotNull As Boolean) As String
        Dim dialect = config.ActualDialect
        Dim result As New List(Of String)
        result.Add(Me.DefinicionMinima(config))
        ' incluirNotNull lets callers add the nullability word explicitly. The parts are joined
        ' with single spaces.
        If incluirNotNull Then
            result.Add(If(Me.IsNotNull, "NOT NULL", "NULL"))
        End If
        Return result.JoinSpace
    End Function

    Public Function DefinicionMinima(config As Config) As String
        Dim dataTypeScript As String = Me.DataTypeAndCollate(config)
        ' ColumnName may be Nothing, for example for a definition that hangs under a select
        ' Column.
        Dim columnNameScript As SqlString = Me.ColumnName?.Code(config)
        ' On IsRenreVo the name is written as is. Elsewhere a missing name falls back to the
        ' alias of the enclosing Column.
        If config.IsRenreVo Then
            Return String.Format("{0} {1}", columnNameScript, dataTypeScript).TrimAllWhitespace
        Else
            If columnNameScript IsNot Nothing Then
                Return String.Format("{0} {1}", columnNameScript, dataTypeScript).TrimAllWhitespace
            End If
            Dim parentColumn As Column = Me.AscendienteTipo(Of Column)()
            ' Without a Column ancestor, the name part formats as empty and only the type text is
            ' left after trimming.
            Return String.Format("{0} {1}", parentColumn?.AliasEncorchetado(config), dataTypeScript).TrimAllWhitespace
        End If
    End Function

    Public Function DataTypeAndCollate(config As Config) As String
        ' With no data type only the collation is written (a select column's "AS alias COLLATE x").
        If Me.DataType Is Nothing Then Return If(Me.Collation Is Nothing, "", Me.Collation.Code(config).SQL)
        ' The leading space separates type from collation. Trim removes stray edges.
        Dim collationScript As String = If(Me.Collation Is Nothing, "", " " & Me.Collation.Code(config))
        Return (Me.DataType.Code(config) & collationScript).Trim
    End Function

    ''' <summary>
    ''' columnName columnDataTypeAndCollation columnConstraints
    ''' </summary>
    Friend Function CodeEnCreateTable(config As Config) As String
        ' Computed columns skip the type-based path. Code writes them as "name AS expression".
        If Me.Computed IsNot Nothing Then
            Return Me.Code(config)
        End If
        Dim result As New List(Of String)
        ' RenreVo output writes the constraint list as it is, without IDENTITY or an implied NOT
        ' NULL.
        If config.IsRenreVo Then
            result.Add(Me.DefinicionMinima(config))
            result.Add(Me.ConstraintList?.CodeEnCreateTable(config))
        Else
            result.Add(Me.DefinicionMinima(config))
            ' Autoincrement types get an explicit IDENTITY(1,1) after the type.
            If Me.DataType?.IsAutoincrement Then
                result.Add("IDENTITY(1,1)")
            End If
            If Me.ConstraintList IsNot Nothing Then
                result.Add(Me.ConstraintList?.CodeEnCreateTable(config))
                ' NOT NULL is added only when nullability is implied (primary key or BK mark) and
                ' the list does not already carry null information, so it is not written twice.
                If Me.IsNotNull And (Not Me.ConstraintList.ContieneNullInfo) Then
                    result.Add("NOT NULL")
                End If
            Else
                If Me.IsNotNull Then
                    result.Add("NOT NULL")
                End If
            End If
        End If
        ' The parts are trimmed and then joined with single spaces.
        Return result.TrimAllWhitespace().JoinSpace
    End Function

    ''' <summary>
    ''' A column's own foreign key is written as a table constraint, never as a separate ADD.
    ''' </summary>
    Private ReadOnly Property ICreateColumn_IsAddForeignKeyConstraint As Boolean Implements ICreateColumn.IsAddForeignKeyConstraint
        Get
            Return False
        End Get
    End Property

    Private Function ICreateColumn_CodeEnCreateTable(config As Config) As String Implements ICreateColumn.CodeEnCreateTable
        Return Me.CodeEnCreateTable(config)
    End Function

    ''' <summary>
    ''' columnName columnDataTypeAndCollation columnConstraints
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Dim constraintsScript As String = ""
        If Me.ConstraintList IsNot Nothing Then
            constraintsScript = Me.ConstraintList.Code(config)
        End If
        If Me.Computed IsNot Nothing Then
            ' A computed column writes only "name AS expression". Its constraint script is not
            ' included.
            Return String.Format("{0} AS {1}", Me.ColumnName?.Code(config), Me.Computed.Code(config))
        End If
        ' Trim removes the trailing space when the column has no constraints.
        Return String.Format("{0} {1}", Me.DefinicionMinima(config), constraintsScript).Trim
    End Function

    Public Function Name() As String
        Dim realName = Me.ColumnName?.FullName
        ' A leading "#" is removed, so a full name "#Orders" yields "Orders".
        Return If(realName?.StartsWith("#"), realName.Substring(1), realName)
    End Function

    Private Function ICreateColumn_Name() As String Implements ICreateColumn.Name
        Return Me.Name
    End Function

    Private Function IColumn_Name() As String Implements IColumn.Name
        Return Me.Name
    End Function

    Private Function columnConstraints() As IEnumerable(Of Constraint)
        If Me.ConstraintList Is Nothing Then
            ' An empty array makes the lookups below return Nothing when there is no constraint
            ' list.
            Return New Constraint() {}
        End If
        Return Me.ConstraintList.Items
    End Function

    ''' <summary>
    ''' Puede devolver Nothing
    ''' </summary>
    Public ReadOnly Property NullNotNullConstraint As INullNotNullConstraint
        Get
            ' Each of these lookups expects at most one constraint of its type in the list.
            Return Me.columnConstraints.SingleOrDefaultOfType(Of NullNotNullConstraint)()
        End Get
    End Property

    ''' <summary>
    ''' Puede devolver Nothing
    ''' </summary>
    Public ReadOnly Property ForeignKey As IForeignConstraint
        Get
            Return Me.columnConstraints.SingleOrDefaultOfType(Of ForeignConstraint)()
        End Get
    End Property

    Public Function CheckConstraint() As CheckConstraint
        Return Me.columnConstraints.SingleOrDefaultOfType(Of CheckConstraint)()
    End Function

    Private Function IColumn_ComputedExpression() As IExpression Implements IColumn.ComputedExpression
        Return Me.Computed
    End Function

    Public Function BkMark() As Boolean Implements IColumn.IsBK
        ' False when the column has no name.
        Return Me.ColumnName IsNot Nothing AndAlso Me.ColumnName.TieneMarcaBK
    End Function

    ''' <summary>
    ''' Devuelve los atributos de la columna
    ''' </summary>
    Public Iterator Function Information() As IEnumerable(Of InformationItem) Implements InformationNode.Information
        ' Table attributes appear only when the column sits under a CreateTable. The column
        ' attributes after them are yielded in every case.
        Dim table As CreateTable = Me.AscendienteTipo(Of CreateTable)()
        If table IsNot Nothing Then
            Yield New InformationItem("TABLE_CATALOG", table.TableName.DatabaseName())
            Yield New InformationItem("TABLE_SCHEMA", table.TableName.Schema)
            Yield New InformationItem("TABLE_NAME", table.TableName.Name)
        End If
        Yield New InformationItem("COLUMN_NAME", Me.Name)
        ' The inverse of IsNotNull, so primary key and BK-marked columns report "NO".
        Yield New InformationItem("IS_NULLABLE", If(Me.IsNotNull, "NO", "YES"))
        Yield New InformationItem("DATA_TYPE", Me.DataType.Name)
        Yield New InformationItem("CHARACTER_MAXIMUM_LENGTH", Me.DataType.CharMaxLenght)
        Yield New InformationItem("NUMERIC_PRECISION", Me.DataType.NumericPrecision)
        Yield New InformationItem("NUMERIC_SCALE", Me.DataType.NumericScale)
        Yield New InformationItem("IS_PK", If(Me.IsPK, "YES", "NO"))
        ' Same test as IsFK.
        Yield New InformationItem("IS_FK", If(Me.ForeignKey IsNot Nothing, "YES", "NO"))
    End Function


End Class
