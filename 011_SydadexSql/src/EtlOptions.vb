''' <summary>
''' Holds settings read through IEtlOptions: names of the insert, update and delete timestamp
''' columns and of a start and end column pair, plus the expression that supplies the current date.
''' All values start unset except CreateProcedureExtendedProperties, which defaults to True, and
''' DefaultEndDate is nullable.
''' </summary>
Public Class EtlOptions
	Implements IEtlOptions

	Public Property InsertedDateColumnName() As String Implements IEtlOptions.InsertedDateColumnName
	Public Property UpdatedDateColumnName() As String Implements IEtlOptions.UpdatedDateColumnName
	Public Property DeletedDateColumnName() As String Implements IEtlOptions.DeletedDateColumnName
	Public Property CurrentDateExpression() As IExpression Implements IEtlOptions.CurrentDateExpression
	Public Property StartDateColumnName() As String Implements IEtlOptions.StartDateColumnName
	Public Property EndDateColumnName() As String Implements IEtlOptions.EndDateColumnName
	Public Property DefaultEndDate() As System.DateTime? Implements IEtlOptions.DefaultEndDate
	Public Property CreateProcedureExtendedProperties() As Boolean = True Implements IEtlOptions.CreateProcedureExtendedProperties
End Class
