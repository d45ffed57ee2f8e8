''' <summary>
''' Collects the columns and table constraints of a CREATE TABLE body and renders them as one
''' comma-separated list. Columns that carry their own primary key or foreign key are turned into
''' extra table constraints by AdditionalTableConstraints, which builds them on first call and
''' caches them. Code appends those extra constraints only for IsSql output, and AllConstraints
''' returns them after the explicit constraints of type Constraint. The primary key name is read
''' from the parent node's TableName when that parent is a CreateTable.
''' </summary>
Friend Class CreateColumnList
    Inherits ScriptNodeList(Of ICreateColumn)

    Sub New(column As ICreateColumn)
        MyBase.New(column)
    End Sub

    Friend ReadOnly Property TableConstraintPrimaryKey As TableConstraint
        Get
            For Each item In Me.Items
                Dim tb = ExtensionesDeObject_Sql.TryCast(Of TableConstraint)(item)
                ' When item is not a TableConstraint, tb is Nothing and the condition is Nothing,
                ' which If treats as False, so the loop moves on; the first primary key constraint
                ' found is returned.
                If tb?.IsConstraintPrimaryKey Then Return tb
            Next

            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Foreign keys written as separate ADD statements are kept only for RenreVo. For SQL
    ''' Server, column-level keys are appended as table constraints after the items, again
    ''' without foreign keys.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Dim items = (From i In Me.Items
            Where config.IsRenreVo OrElse Not i.IsAddForeignKeyConstraint
            Select i.CodeEnCreateTable(config)).SkipNulls.ToList
        If config.IsSql Then items.AddRange(AdditionalTableConstraints.Where(Function(tc) Not tc.IsAddForeignKeyConstraint).Select(Function(tc) tc.Code(config).SQL))
        ' Each entry is separated by a comma and a carriage return, so two columns "a INT" and "b
        ' INT" give "a INT," then "b INT" on the next line.
        Return items.Join("," & vbCr)
    End Function
    Public ReadOnly Property Columns As IEnumerable(Of ColumnDefinition)
        Get
            Return Me.Items.OfType(Of ColumnDefinition)
        End Get
    End Property
    Public ReadOnly Property AllConstraints As IEnumerable(Of TableConstraint)
        Get
            Return Me.Constraints.Where(Function(c) c.ConstraintType = ConstraintType.Constraint).Concat(AdditionalTableConstraints) ''Sin Drop
        End Get
    End Property
    Public ReadOnly Property Constraints As IEnumerable(Of TableConstraint)
        Get
            Return Me.Items.OfType(Of TableConstraint)
        End Get
    End Property
    Private _AdditionalTableConstraints As IEnumerable(Of TableConstraint)
    Friend Function AdditionalTableConstraints() As IEnumerable(Of TableConstraint)
        ' The list is built once from the columns present at that moment and reused by every later
        ' call to Code and AllConstraints.
        If _AdditionalTableConstraints Is Nothing Then
            Dim l As New List(Of TableConstraint)
            Dim pk = Columns.Where(Function(c) c.PrimaryKeyConstraint IsNot Nothing).ToList
            ' If the parent is not a CreateTable, td and pkName are both Nothing.
            Dim td = ExtensionesDeObject_Sql.TryCast(Of CreateTable)(Me.Padre)?.TableName
            Dim pkName As String = td?.PrimaryKeyName
            If pk.Count Then
                Dim columnsNames = String.Join(",", pk.Select(Function(c) c.Name.SinCorchetes.EncorchetaSiToca))
                ' All primary key columns are merged into a single constraint that takes its
                ' clustered type from the first column; when the description is empty, Replace
                ' removes the doubled space, leaving "PRIMARY KEY (a,b)".
                l.Add(New TableConstraint(pkName, $"PRIMARY KEY {pk.First.PrimaryKeyConstraint.ClusteredType.DescriptionAttribute} ({columnsNames})".Replace("  ", " ")))
            End If
            Dim fks = Columns.Where(Function(c) c.ForeignKey IsNot Nothing)
            For Each column In fks
                ' Each foreign key column gets its own constraint and assumes its ForeignKey is a
                ' ForeignConstraint.
                Dim constraint = ExtensionesDeObject_Sql.Cast(Of ForeignConstraint)(column.ForeignKey).ToTableConstraint(column.Name, Nothing)
                l.Add(constraint)
            Next

            _AdditionalTableConstraints = l
        End If
        Return _AdditionalTableConstraints
    End Function


End Class
