' Target SQL dialects with display names in each Description; SQLServer is first at value 0, so an
' unset dialect variable means SQL Server.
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
End Enum
