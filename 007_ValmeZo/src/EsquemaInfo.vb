''' <summary>
''' Groups a database's tables by schema: Tablas filters DatabaseInfo.Tablas by schema name on every
''' read, and ForgetTables delegates to the shared DatabaseInfo without passing this schema.
''' </summary>
Public Class EsquemaInfo

	Friend DatabaseInfo As DatabaseInfo

	Public Property Nombre As String

	Public Sub New(db As DatabaseInfo, nombreEsquema As String)
		Me.DatabaseInfo = db
		Nombre = nombreEsquema
	End Sub


	Public ReadOnly Property Tablas As IEnumerable(Of TablaInfo)
		Get
			Return DatabaseInfo.Tablas.Where(Function(t) t.NombreEsquema = Me.Nombre).ToList
		End Get
	End Property

	Public Sub ForgetTables()
		DatabaseInfo.ForgetTables()
	End Sub

End Class
