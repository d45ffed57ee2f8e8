''' <summary>
''' Builds an ALTER TABLE statement that turns checking on or off for every constraint of one table,
''' with an optional prefix placed before CHECK or NOCHECK.
''' </summary>
Friend Class AlterTableConstraints
  Inherits SqlStm

  'ALTER TABLE [Articulos.] NOCHECK CONSTRAINT ALL
  Private ReadOnly TableName As TableName
  Private ReadOnly EsCheck As Boolean
  Private ReadOnly WithCheck As String

  Public Sub New(tabla As TableName, withCheck As String, esCheck As Boolean)
    ' No main identifier is passed, so MainIdentifier stays Nothing for this statement.
    MyBase.New(InstructionType.AlterTableConstraint)
    Me.TableName = tabla
    Me.WithCheck = withCheck
    Me.EsCheck = esCheck
  End Sub

  Friend Overrides Function SqlCode(config As Config) As SqlString
    Dim todas = If(EsCheck, "CHECK", "NOCHECK")
    ' Example: withCheck "WITH" and esCheck False give "WITH NOCHECK"; a Nothing withCheck leaves
    ' the keyword alone.
    If WithCheck IsNot Nothing Then todas = WithCheck & " " & todas
    Return $"ALTER TABLE {TableName.Code(config)} {todas} CONSTRAINT ALL"
  End Function

End Class
