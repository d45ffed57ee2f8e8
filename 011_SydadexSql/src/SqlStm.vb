''' <summary>
''' Base for every SQL statement node: it stores the statement kind and main identifier, renders
''' code and serves both IInstruccion and IStatement, with the IStatement members forwarding to the
''' IInstruccion ones. Subclasses override SqlCode for their text, and Code wraps it, adding a tag
''' line outside SQL output. Transpile sets the shared context first, then generates the SQL strings
''' and applies the context's replacements.
''' </summary>
Public MustInherit Class SqlStm
  Inherits ScriptNode
  Implements IInstruccion, IStatement

  Friend Property Tag As Tag
  Private ReadOnly InstructionType As InstructionType
  Friend _MainIdentifier As IIdentifier

  ''' <summary>
  ''' Shadows the base Location only to implement both interfaces; the value is the base one
  ''' unchanged.
  ''' </summary>
  Public Shadows ReadOnly Property Location As Location Implements IInstruccion.Location, IStatement.Location
    Get
      Return MyBase.Location
    End Get
  End Property

  ''' <summary>
  ''' Where the statement starts in its text (its Location).
  ''' </summary>
  Public ReadOnly Property StatmentTextPosition As TextPosition Implements IStatement.StatmentTextPosition
    Get
      Return MyBase.Location
    End Get
  End Property

  Private Function IStatement_SubInstrucciones() As IEnumerable(Of IStatement) Implements IStatement.SubInstrucciones
    Return SubStatements()
  End Function

  Public ReadOnly Property Type As InstructionType Implements IInstruccion.Type, IStatement.Type
    Get
      Return Me.InstructionType
    End Get
  End Property

  Public Function StatementType() As String Implements IInstruccion.StatementType
    Return Type.DescriptionAttribute
  End Function

  ''' <summary>
  ''' Subclasses may override for a finer label; by default it equals the statement type.
  ''' </summary>
  Public Overridable Function StatementSubtype() As String Implements IInstruccion.StatementSubtype
    Return StatementType()
  End Function

  Public ReadOnly Property MainIdentifier As IIdentifier Implements IInstruccion.MainIdentifier, IStatement.MainIdentifier
    Get
      Return _MainIdentifier
    End Get
  End Property

  Public Sub New(t As InstructionType)
    Me.New(t, Nothing)
  End Sub

  Friend Sub New(t As InstructionType, mainIdentifier As Identifier)
    Me.InstructionType = t
    _MainIdentifier = mainIdentifier
  End Sub

  ''' <summary>
  ''' Statement classes override this rather than Code, so the tag handling in Code still applies to
  ''' their text.
  ''' </summary>
  Friend Overridable Function SqlCode(config As Config) As SqlString
    Return MyBase.Code(config)
  End Function

  Friend Overrides Function Code(config As Config) As SqlString
    ' And, not AndAlso, evaluates both sides, so config.IsSql is read even when Tag is Nothing.
    If Me.Tag IsNot Nothing And Not config.IsSql Then
      Dim sb As New Text.StringBuilder
      ' The tag is flattened to one line and written above the statement's SQL.
      sb.AppendLine(Me.Tag.Code(config).EnUnaLinea)
      sb.AppendLine(SqlCode(config).SQL)
      Return sb.ToString
    Else
      Return SqlCode(config)
    End If
  End Function

  Public Function RenreVo() As String Implements IInstruccion.RenreVo
    Return Code(New Config With {.OutputType = CodeType.RenreVo})
  End Function

  Public Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String) Implements IInstruccion.Transpile, IStatement.Transpile
    ' A missing context is replaced by a default SharedContext, so every later step has a context
    ' to read.
    If sharedContext Is Nothing Then sharedContext = New Global.Sydadex.Sql.SharedContext
    ' TranspileContext is set before SQLs runs so generation can read this context.
    TranspileContext = sharedContext
    Dim replacements = sharedContext?.Replacements
    ' ToList forces generation now, while TranspileContext still refers to this context. A statement
    ' that gives no SQL (a declared object or logger) yields Nothing, and is left out.
    Return SQLs(sharedContext).Where(Function(s) s IsNot Nothing).Select(Function(s) ExtensionesDeString.Replace(s.SQL, replacements)).ToList
  End Function

  Public Function Items() As IEnumerable(Of IInstruccion) Implements IInstruccion.Items
    Return SubInstrucciones
  End Function

  Public Function Identifiers() As IEnumerable(Of IIdentifier) Implements IInstruccion.Identifiers, IStatement.Identifiers
    Return IIdentifiers
  End Function

  Public Function SentenciaSelect() As SelectStm
    ' Only a UnionStatement carries a select; any other statement returns Nothing.
    If TypeOf Me Is UnionStatement Then
      Return DirectCast(Me, UnionStatement).SelectStatement
    Else
      Return Nothing
    End If
  End Function

  Public ReadOnly Property Parent As IInstruccion Implements IInstruccion.Parent
    Get
      ' Walks up the Padre chain, skipping nodes that are not instructions, and returns the
      ' nearest instruction or Nothing past the root.
      Dim node As ScriptNode = Me
      While node IsNot Nothing
        node = node.Padre
        If TypeOf node Is IInstruccion Then
          Return DirectCast(node, IInstruccion)
        End If
      End While
      Return Nothing
    End Get
  End Property

#Region "IStatement"

  Private ReadOnly Property IStatement_RenreVo As String Implements IStatement.RenreVo
    Get
      Return RenreVo()
    End Get
  End Property

  Private ReadOnly Property IStatement_StatementType As String Implements IStatement.StatementType
    Get
      Return StatementType()
    End Get
  End Property

  Private ReadOnly Property IStatement_StatementSubtype As String Implements IStatement.StatementSubtype
    Get
      Return StatementSubtype()
    End Get
  End Property

  Private ReadOnly Property IStatement_Items As IEnumerable(Of IStatement) Implements IStatement.Items
    Get
      ' Sub-instructions that do not implement IStatement are dropped, and the list is built at
      ' once.
      Return Items().OfType(Of IStatement).ToList
    End Get
  End Property

  Private ReadOnly Property IStatement_Parent As IStatement Implements IStatement.Parent
    Get
      ' Gives Nothing when the parent instruction is not also an IStatement.
      Return TryCast(Parent, IStatement)
    End Get
  End Property

#End Region

End Class
