''' <summary>
''' Splits a multi-part SQL object name once, at construction, into FullName, Parts, Name and
''' Schema, and derives database, schema-qualified and key forms from them on demand. Type turns an
''' unqualified table reference into a CTE by searching enclosing WITH lists through the Padre
''' chain, so its answer depends on where the node sits. ViewName, SchemaName and TableName fix the
''' identifier type. SchemaName splits on plain dots. When generating code, TableName chooses
''' between a substituted variable, a bare reserved function, a name without its database, and a
''' dialect-bracketed name, and it also builds default key and index names and DROP INDEX text.
''' </summary>
Class Identifier
    Inherits br
    Implements IIdentifier

    Friend ReadOnly Parts As IEnumerable(Of String)
    Public ReadOnly Property Schema As String Implements IIdentifier.Schema
    Public ReadOnly Property Name As String Implements IIdentifier.Name
    Public ReadOnly Property FullName As String Implements IIdentifier.FullName
    Private ReadOnly _Type As IdentifierType
    Public Sub New(ByVal type As IdentifierType, ByVal nombreCompleto As String)
        _Type = type
        _FullName = nombreCompleto.EncorchetaConsiderandoPuntos
        Parts = nombreCompleto.DividePorPuntosConsiderandoCorchetes

        _Name = Parts.Last
        ' For parts db, dbo, t, Name is t as parsed and Schema is dbo after SinCorchetes; a single
        ' part leaves Schema empty, which Type depends on.
        If Parts.Count > 1 Then _Schema = Parts.Reverse.ElementAt(1).SinCorchetes() Else _Schema = String.Empty
    End Sub

    Public ReadOnly Property Type As IdentifierType Implements IIdentifier.Type
        Get
            ' Only a table reference without a schema is checked against CTE names, and a name
            ' directly under a WithItem counts as a CTE at once.
            If Me._Type = IdentifierType.Table _
                And Schema = String.Empty Then
                Dim sn As ScriptNode = Me
                If TypeOf sn.Padre Is WithItem Then
                    Return IdentifierType.Cte
                End If
                Dim wl As WithList = Nothing
                ' Climbs from this node itself and stops at the first node holding a non-empty
                ' WITH list, so outer lists beyond it are not searched.
                While sn IsNot Nothing AndAlso wl Is Nothing
                    wl = WithDe(sn)
                    sn = sn.Padre
                End While

                If wl IsNot Nothing Then
                    Dim item = Enumerable.FirstOrDefault(wl.Items.Where(
                        Function(i) i.TableName.Name.ToUpperInvariant = Name.ToUpperInvariant))

                    If item IsNot Nothing Then Return IdentifierType.Cte
                End If
            End If
            Return Me._Type
        End Get
    End Property

    ''' <summary>
    ''' For a union, looks in its first child node, recursively; SingleOrDefault gives Nothing when
    ''' there is no non-empty WithList child and throws if there are two.
    ''' </summary>
    Private Shared Function WithDe(ByVal sn As ScriptNode) As WithList
        If TypeOf sn Is UnionStatement Then
            Return WithDe(sn.Nodes.First)
        End If
        Return DirectCast(sn.Nodes.SingleOrDefault(
            Function(n) TypeOf n Is WithList AndAlso n.Nodes.Count <> 0),
            WithList)
    End Function

    Friend Function DbPrefix() As String
        ' For db.dbo.t this yields the database part plus a dot, otherwise an empty string, so
        ' callers can prepend it unconditionally.
        Return If(TieneDatabase(), Me.DatabaseName & ".", "")
    End Function

    Public Overridable Function TieneDatabase() As Boolean
        Return FullName.DividePorPuntosConsiderandoCorchetes.Count > 2
    End Function

    Public Overridable Function DatabaseName() As String
        ' Third part from the end: db for both db.dbo.t and srv.db.dbo.t; fewer than three parts
        ' give an empty string.
        Return If(TieneDatabase(),
            FullName.DividePorPuntosConsiderandoCorchetes().Reverse.ElementAt(2),
            String.Empty)
    End Function

    Public Function HasSchema() As Boolean
        Return Not Schema.IsNullOrEmpty()
    End Function

    Public Function NombreConEsquema() As String
        Dim nombre = FullName
        ' Only a name with exactly three parts is shortened, dropping the database; one, two or
        ' four parts return FullName unchanged.
        Return If(nombre.DividePorPuntosConsiderandoCorchetes.Count = 3, $"{Schema}.{Name}", nombre)
    End Function

    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Return Me.FullName
    End Function

    ' An identifier is also a value (IdentifierValue, ColumnName), so it answers as a value with no subexpressions.
    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return Enumerable.Empty(Of Expression)
    End Function

    Public Function EsIdenticoA(ByVal id As Identifier) As Boolean
        Return FullName.ToUpperInvariant = id.FullName.ToUpperInvariant
    End Function

End Class

Class ViewName
    Inherits Identifier

    Public Sub New(ByVal nombreCompleto As String)
        MyBase.New(IdentifierType.View, nombreCompleto)
    End Sub

End Class


Class SchemaName
    Inherits Identifier

    Public Sub New(ByVal nombreCompleto As String)
        MyBase.New(IdentifierType.Schema, nombreCompleto)
    End Sub

    ''' <summary>
    ''' Uses a plain Split on dots, unlike the base class, and any dot counts as a database prefix,
    ''' so db.s gives True.
    ''' </summary>
    Public Overrides Function TieneDatabase() As Boolean
        Return FullName.Split("."c).Count <> 1
    End Function

    Public Overrides Function DatabaseName() As String
        ' For db.s this is db; without a dot the whole FullName comes back, not an empty string.
        Return If(TieneDatabase(),
            FullName.Split("."c).Reverse.ElementAt(1),
            FullName)
    End Function

    Friend Overrides Function Code(ByVal config As Config) As SqlString
        ' SQL output writes a database-qualified schema as its last part only: db.s gives s.
        If config.IsSql And Me.TieneDatabase Then
            Return FullName.Split("."c).Last
        End If
        Return MyBase.Code(config)
    End Function
End Class


Class TableName
    Inherits Identifier

    Public Sub New(ByVal nombreCompleto As String)
        MyBase.New(IdentifierType.Table, nombreCompleto)
    End Sub

    ''' <summary>
    ''' Checked against FullNameWithoutBrackets, so these names are written bare instead of
    ''' bracketed.
    ''' </summary>
    Private ReadOnly KnownReservedFunctions As New ConcurrentStringSet({"openquery"})
    ''' <summary>
    ''' The nearest enclosing CREATE VIEW, PROCEDURE or FUNCTION decides by comparing DatabaseName;
    ''' with no database part or no such ancestor the result is False.
    ''' </summary>
    Private Function EstaDentroCreateViewProcedureOrFunction() As Boolean
        If TieneDatabase() Then
            Dim sn As ScriptNode = Me
            While sn IsNot Nothing
                If TypeOf sn Is CreateViewStatement Then
                    Return Me.DatabaseName = DirectCast(sn, CreateViewStatement).DatabaseName
                ElseIf TypeOf sn Is CreateProcedureStm Then
                    Return Me.DatabaseName = DirectCast(sn, CreateProcedureStm).DatabaseName
                ElseIf TypeOf sn Is CreateFunctionStm Then
                    Return Me.DatabaseName = DirectCast(sn, CreateFunctionStm).DatabaseName
                End If
                sn = sn.Padre
            End While
        End If
        Return False
    End Function

    Public Function IsVariableName(ByVal config As Config) As Boolean
        ' And and AndAlso share precedence and run left to right: a dictionary must exist,
        ' FullName must start with one @ but not @@, and the dictionary must contain it.
        Return config.Dictionary IsNot Nothing _
             AndAlso FullName.StartsWith("@") _
                    And Not FullName.StartsWith("@@") _
                        AndAlso config.Dictionary.ContainsVariable(FullName)
    End Function

    Friend Overrides Function Code(ByVal config As Config) As SqlString
        ' The order sets priority. A variable becomes the code of its dictionary node, a reserved
        ' function stays bare, and a same-database name inside a view or routine loses its
        ' database part. Only then is bracketing applied, for config.Dialect or, outside SQL, for
        ' SQLServer.
        If IsVariableName(config) Then
            Return DirectCast(config.Dictionary.ItemVariable(FullName), ScriptNode).Code(config)
        ElseIf KnownReservedFunctions.ContainsKey(FullNameWithoutBrackets) Then
            Return FullNameWithoutBrackets
        ElseIf EstaDentroCreateViewProcedureOrFunction() Then
            Return NombreConEsquema()
        ElseIf config.IsSql Then
            Return FullName.EncorchetaConsiderandoPuntos(config.Dialect)
        End If
        Return FullName.EncorchetaConsiderandoPuntos(SqlDialect.SQLServer)
    End Function

    Public Function TableKey() As String
        Return FullName.ToUpperInvariant.EncorchetaSiToca
    End Function

    Public ReadOnly Property FullNameWithoutBrackets As String
        Get
            Return FullName.Replace("[", String.Empty).Replace("]", String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Nombre de la primary key de la tabla.
    ''' </summary>
    Public ReadOnly Property PrimaryKeyName As String
        Get
            Return Me.TablePrimaryKeyName
        End Get
    End Property

    ''' <summary>
    ''' A single-column, non-partial index uses DefaultIndexName. Otherwise the name is the index
    ''' description, the unbracketed table, and the columns in parentheses. A partial index adds "
    ''' PARTIAL " and five MD5 characters of the uppercased predicate, so different filters on the
    ''' same columns get distinct names.
    ''' </summary>
    ''' <summary>
    ''' The name given to the primary key of the table.
    ''' </summary>
    Friend ReadOnly Property TablePrimaryKeyName As String
        Get
            Return $"{UniqueType.PrimaryKey.DescriptionAttribute} {Me.FullNameWithoutBrackets}"
        End Get
    End Property

    ''' <summary>
    ''' The name given to the index of one column of the table.
    ''' </summary>
    Friend Function DefaultIndexName(column As String) As String
        Return ConstraintType.Index.DescriptionAttribute() & " " & $"{Me.FullNameWithoutBrackets}({column})"
    End Function

    Public Function GetDefaultIndexName(ByVal cols As IEnumerable(Of String),
                                        Optional ByVal partialPredicateList As Sydadex.Sql.PredicateList = Nothing) _
                                                                                               As String
        ' A single column with a predicate takes the general path, so it still gets the PARTIAL
        ' suffix.
        If cols.Count = 1 And partialPredicateList Is Nothing Then
            Return Me.DefaultIndexName(cols.Single)
        End If
        Dim whereCode = ""
        If partialPredicateList IsNot Nothing Then
            whereCode = " PARTIAL " & partialPredicateList.RenreVo.ToUpper.MD5().Left(5)
        End If
        Return ConstraintType.Index.DescriptionAttribute() & " " +
                $"{Me.FullNameWithoutBrackets}({cols.JoinComma})" & whereCode
    End Function

    Public Function DropIndexCode(ByVal indexName As String,
                                  ByVal ifExists As Boolean,
                                  ByVal config As Config) As String
        Dim output As New System.Text.StringBuilder
        ' The guard checks sysindexes for the uppercased, unbracketed name, while the DROP line
        ' keeps indexName as given and renders the table through Code.
        If ifExists Then
            output.AppendLine($"IF EXISTS (select name from sysindexes where upper(name)='{indexName.ToUpperInvariant.Desencorcheta}')")
        End If
        output.AppendLine($"DROP INDEX {indexName} ON {Me.Code(config)}")
        Return output.ToString
    End Function

End Class
