Imports Sydadex.Code

''' <summary>
''' sql sydadex solo (crea extended property)
''' </summary>
''' <remarks></remarks>
Friend Class ExtendedPropertyName
    Inherits Identifier
    Sub New(name As String)
        MyBase.New(IdentifierType.ExtendedProperty, name)
    End Sub
End Class

''' <summary>
''' sql sydadex solo
''' no tiene base de datos
''' </summary>
''' <remarks></remarks>
Class CreateExtendedPropertyStm
    Inherits SqlStm
    Public Sub New(orReplace As Boolean, name As ExtendedPropertyName, procedureName As ProcedureName, value As Expression)
        MyBase.New(InstructionType.CreateExtendedProperty)
        Me.OrReplace = orReplace
        Me.ExtendedPropertyName = name
        Me.ProcedureName = procedureName
        Me.Expression = value
    End Sub
    Private ReadOnly ExtendedPropertyName As ExtendedPropertyName
    Private ReadOnly ProcedureName As ProcedureName
    Private ReadOnly Expression As Expression
    Private ReadOnly OrReplace As Boolean

    ''' <summary>
    ''' Gives one statement for RenreVo, and for SQL Server an optional drop followed by
    ''' sp_addextendedproperty.
    ''' </summary>
    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
        ''Solo renreVo
        If config.IsRenreVo Then
            Dim orReplaceCode = If(Me.OrReplace, "OR REPLACE ", String.Empty)
            Yield $"CREATE {orReplaceCode}EXTENDED PROPERTY {Me.ExtendedPropertyName.Code(config)} ON PROCEDURE {Me.ProcedureName.Code(config)} WITH VALUE {Me.Expression.Code(config)}"
        Else
            ' sp_addextendedproperty fails if the property already exists, so OR REPLACE
            ' becomes a drop first. The drop is written in the RenreVo dialect and
            ' transpiled, and Single requires it to produce exactly one statement.
            If Me.OrReplace Then
                ''HAY QUE HACER DROP ANTES
                Yield ExtensionesDeString.Transpile($"DROP EXTENDED PROPERTY IF EXISTS {Me.ExtendedPropertyName.Code(config)} ON PROCEDURE {Me.ProcedureName.Code(config)}", config).Single
            End If


            ' A null or empty schema falls back to dbo, because the stored procedure needs an
            ' explicit level0name.
            Dim esquema = Me.ProcedureName.Schema.NullIfEmpty.IfIsNull("dbo")
            ''crear la extended property
            Dim code = $"EXEC sys.sp_addextendedproperty @level0type = 'SCHEMA', " & _
            $" @level0name = '{esquema}',   " & _
            $" @level1type = 'PROCEDURE', @level1name = '{Me.ProcedureName.Name}', @name = '{Me.ExtendedPropertyName.Name}', @value={Me.Expression.Code(config)} "
            Yield code
        End If
    End Function

End Class

''' <summary>
''' sql sydadex solo
''' </summary>
''' <remarks></remarks>
Class DropExtendedPropertyStm
    Inherits SqlStm
    Public Sub New(ifExists As CreateModifiers, name As ExtendedPropertyName, procedureName As ProcedureName)
        MyBase.New(InstructionType.DropExtendedProperty)
        ' Compares the modifier with IfExists and stores the Boolean result. It is not a
        ' double assignment.
        Me.IfExists = ifExists = CreateModifiers.IfExists
        Me.ExtendedPropertyName = name
        Me.ProcedureName = procedureName
    End Sub
    Private ReadOnly ExtendedPropertyName As ExtendedPropertyName
    Private ReadOnly ProcedureName As ProcedureName
    Private ReadOnly IfExists As Boolean

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsRenreVo Then
            Dim ifExistsCode = If(Me.IfExists, "IF EXISTS ", String.Empty)
            Return $"DROP EXTENDED PROPERTY {ifExistsCode}{Me.ExtendedPropertyName.Code(config)} ON PROCEDURE {Me.ProcedureName.Code(config)}" '' no usa la base de datos
        Else
            Dim sb As New System.Text.StringBuilder
            ' Same dbo fallback as the create, so both target the same schema.
            Dim esquema = Me.ProcedureName.Schema.NullIfEmpty.IfIsNull("dbo")
            If IfExists Then
                ' minor_id=0 limits the match to the procedure itself, excluding column-level
                ' properties. class=1 selects object properties.
                Dim sqlIfExists = $"select p.Name from sys.extended_properties  p inner join sys.all_objects  sp using (major_id object_id) where p.minor_id=0 AND p.class=1 and SCHEMA_NAME(sp.schema_id)='{esquema}' AND sp.name='{Me.ProcedureName.Name}' and p.Name ='{Me.ExtendedPropertyName.Name}'"
                ' Transpiled, then flattened to one line so it fits inside the IF EXISTS
                ' parentheses.
                sb.AppendLine($"IF EXISTS ({ExtensionesDeString.EnUnaLinea(ExtensionesDeString.Transpile(sqlIfExists, config).Single)})")
            End If


            sb.AppendLine($"EXEC sys.sp_dropextendedproperty @level0type = 'SCHEMA',  @level0name = '{esquema}',    @level1type = 'PROCEDURE', @level1name = '{Me.ProcedureName.Name}', @name = '{Me.ExtendedPropertyName.Name}' ")

            Return sb.ToString
        End If
    End Function
End Class
