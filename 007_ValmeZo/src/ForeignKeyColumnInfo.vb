''' <summary>
''' One column pair of a foreign key.
''' </summary>
Public Class ForeignKeyColumnInfo
  Inherits ItemInfo
  Public Property Position As Integer
  Public Property ColumnName As String
  ''' <summary>
  ''' The column in the referenced table that ColumnName points to.
  ''' </summary>
  Public Property ReferencedColumnName As String

  Public Sub New(row As DataRow)
    MyBase.New(row)
  End Sub

#Region "Comunes"

  ''' <summary>
  ''' Gets or sets the name of the database.
  ''' </summary>
  Public Property DatabaseName As String
  ''' <summary>
  ''' Gets or sets the schema name.
  ''' </summary>
  Public Property SchemaName As String

  Public Property TableName As String
  Public Property ConstraintName As String
  Public Property IsNullable As Boolean

#End Region

End Class
