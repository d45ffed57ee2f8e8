Imports System.ComponentModel

''' <summary>
''' Each Description is a display name; SQLServer is 0, the default value.
''' </summary>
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

   End Enum
