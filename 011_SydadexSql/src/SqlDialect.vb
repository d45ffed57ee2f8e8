' Enumerates SQL dialects 0 to 15, each with a display Description, and then None as 16. Because
' None is not zero, an unset SqlDialect reads as SQLServer rather than None.
Imports System.ComponentModel

Public Enum SqlDialect

	<Description("SQL Server")>
	SQLServer

	<Description("ANSI (Postgres)")>
	Postgres

	<Description("Oracle")>
	Oracle

	<Description("MySql")>
	MySql

	<Description("Microsoft Access")>
	Access

	<Description("Microsoft Excel")>
	Excel

	<Description("ANSI-92")>
	Ansi92

	<Description("ANSI (Otro)")>
	Other

	<Description("Snowflake")>
	Snowflake

	<Description("Databricks")>
	Databricks

	<Description("Google BigQuery")>
	BigQuery

	<Description("Amazon Redshift")>
	Redshift

	<Description("Microsoft Fabric")>
	Fabric

	<Description("DuckDB")>
	DuckDB

	<Description("ODBC")>
	ODBC

	<Description("dBase")>
	Dbase

	' No dialect chosen.
	None

	' Names ValmeZo gives the dialects above.
	TransactSql = SQLServer
	''' <summary>
	''' Together with TransactSql, the next three names all equal SQLServer (0), PostgreSql equals
	''' Postgres (1) and Generic equals Other (7). Each one compares equal to its target, so the
	''' value 0 may print under any of its five names.
	''' </summary>
	TSql = SQLServer
	Microsoft = SQLServer
	MicrosoftSql = SQLServer
	PostgreSql = Postgres
	Generic = Other

End Enum
