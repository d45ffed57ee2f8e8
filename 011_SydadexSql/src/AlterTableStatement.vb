''' <summary>
''' Wraps one table alteration and decides how many statements it yields: the alteration's full code
''' sequence for SQL output, otherwise a single ALTER TABLE line.
''' </summary>
Friend Class AlterTableStatement
  Inherits SqlStm

  Friend ReadOnly TableName As TableName
  Private TableAlteration As TableAlteration

  Public Sub New(tabla As TableName, alteration As TableAlteration)
    MyBase.New(InstructionType.AlterTable, tabla)
    Me.TableName = tabla
    Me.TableAlteration = alteration
  End Sub

  ''' <summary>
  ''' Overriding Codes, not SqlCode, lets SQL output return the whole FullAlterTableCode sequence
  ''' rather than one string.
  ''' </summary>
  Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
    Return If(config.IsSql,
      Me.TableAlteration.FullAlterTableCode(Me.TableName, config),
      New SqlString() {TableAlteration.AlterTableCode(TableName, config)})
  End Function

  ''' <summary>
  ''' Forwards to the wrapped alteration.
  ''' </summary>
  Public ReadOnly Property IsAddForeignKeyConstraint As Boolean
    Get
      Return Me.TableAlteration.IsAddForeignKeyConstraint
    End Get
  End Property

End Class
