''' <summary>
''' Base for ETL statements built from a target table, an options clause and a source. The
''' partition-only constructor wraps the partition in a fresh EtlOptionsClause, and both
''' constructors pass Nothing as the fourth EtlStatement argument. Key columns come from the
''' source's PK-marked columns, and the business-key and alter flags are read from EtlOptions. When
''' config.IsSql is set, the parent is a Programa and AddAlter is True, Codes first yields
''' create-or-alter table statements from a dynamically created IRenreVoDynamic, producing none if
''' no instance is created, and then yields the base EtlStatement codes.
''' </summary>
Friend MustInherit Class EtlBaseStatement
	Inherits EtlStatement


	Public Sub New(ByVal type As EtlType, ByVal tableIdentifier As TableName, ByVal partition As PartitionClause, ByVal source As Source)
		Me.New(type, tableIdentifier, New EtlOptionsClause() With {.PartitionClause = partition}, source)
	End Sub

	Public Sub New(ByVal type As EtlType, ByVal tableIdentifier As TableName, ByVal options As EtlOptionsClause, ByVal source As Source)
		MyBase.New(type, tableIdentifier, options, Nothing, source)
	End Sub

	Public Function CreateOrAlterTableAsQuery(config As Config) As IEnumerable(Of String)
		Dim instance = CurrentDomain.CreateConcreteType(Of IRenreVoDynamic)
		Return (instance?.CreateOrAlterTableAsQuery(Me, Global.Sydadex.Sql.TranspileContext.Of(config.Context))).EmptyIfNull.TranspileMany
	End Function

	''' <summary>
	''' The key columns of the source (the columns marked as key).
	''' </summary>
	Friend Function KeyColumns() As IEnumerable(Of String)
		Return Source.ColumnasClave
	End Function

	Friend Overrides ReadOnly Property AddCreateTable As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides ReadOnly Property AddBusinessKey As Boolean
		Get
			Return EtlOptions.AddBk
		End Get
	End Property

	Public ReadOnly Property AddAlter As Boolean
		Get
			Return EtlOptions.AddAlter
		End Get
	End Property

	Private Function CodesBase(config As Config) As IEnumerable(Of SqlString)
		Return MyBase.Codes(config)
	End Function

	Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
		If config.IsSql Then
			Dim connection = config.Context?.Connection
			If TypeOf Parent Is Programa AndAlso EtlOptions.AddAlter Then
				For Each x In CreateOrAlterTableAsQuery(config)
					Yield x
				Next
			End If
		End If
		For Each x In CodesBase(config)
			Yield x
		Next
	End Function



End Class
