' Lists every statement kind of the scripting language, with each member's Description giving its
' keyword text. Members take implicit values counting up from Program at 0, so inserting a member
' anywhere but at the end renumbers all later ones and changes any value kept as a number.
' Description text is not always the member name spelled out, so moving between a keyword and a
' member has to go through the attribute rather than the name.
Imports System.ComponentModel

Public Enum InstructionType
''' <summary>
''' Program alone has no Description attribute, so looking up its keyword text finds none.
''' </summary>
Program
<Description("IF")>
[If]
<Description("WHILE")>
[While]
<Description("BREAK")>
[Break]
<Description("DECLARE TIME TABLE")>
DeclareTimeTable
<Description("DECLARE LOGGER")>
DeclareLogger
<Description("DECLARE VARIABLE")>
DeclareVariable
<Description("DECLARE FILES")>
DeclareFiles
<Description("DECLARE SMTP ACCOUNT")>
DeclareSmtpAccount
<Description("DECLARE GENERIC OBJECT")>
DeclareGenericObject
<Description("CREATE SCHEMA")>
CreateSchema
<Description("CREATE TABLE")>
CreateTable
<Description("CREATE PROCEDURE")>
CreateProcedure
<Description("CREATE VIEW")>
CreateView
<Description("CREATE EXTENDED PROPERTY")>
CreateExtendedProperty
<Description("DROP DATABASE")>
DropDatabase
<Description("DROP USER")>
DropUser
<Description("DROP LOGIN")>
DropLogin
<Description("DROP PROCEDURE")>
DropProcedure
<Description("DROP EXTENDED PROPERTY")>
DropExtendedProperty
<Description("DROP VIEW")>
DropView
<Description("DROP INDEX")>
DropIndex
<Description("DROP SCHEMA")>
DropSchema
<Description("DROP TABLE")>
DropTable
<Description("DROP FUNCTION")>
DropFunction
<Description("CREATE FUNCTION")>
CreateFunction
<Description("CREATE INDEX")>
CreateIndex
<Description("CREATE DATABASE")>
CreateDatabase
<Description("CREATE LOGIN")>
CreateLogin
<Description("CREATE USER")>
CreateUser
<Description("CREATE LINKED SERVER")>
CreateLinkedServer
<Description("USE")>
UseDatabase
<Description("KILL")>
Kill
<Description("ALTER DATABASE")>
AlterDatabase
<Description("ALTER USER")>
AlterUser
<Description("RETURN")>
[Return]
<Description("ALTER TABLE")>
AlterTable
<Description("ALTER TABLE CONSTRAINT")>
AlterTableConstraint
<Description("SET VARIABLE")>
SetVariable
''' <summary>
''' EXECUTE belongs to ExecuteDynamic, while ExecuteDynamicSql below takes EXECUTE DYNAMIC.
''' </summary>
<Description("EXECUTE")>
ExecuteDynamic
<Description("EXECUTE DYNAMIC")>
ExecuteDynamicSql
<Description("SELECT DYNAMIC")>
SelectDynamic
<Description("CREATE")>
Execute
<Description("EXECUTE FILES")>
ExecuteFiles
<Description("SAVE FILES")>
SaveFiles
<Description("PRINT")>
Print
<Description("DELETE")>
Delete
<Description("TRUNCATE")>
Truncate
<Description("ETL")>
Etl
<Description("INSERT")>
Insert
''' <summary>
''' BULK INSERT here is separate from CreateBulk's BULK and ExecuteBulk's EXECUTE BULK further down.
''' </summary>
<Description("BULK INSERT")>
BulkInsert
<Description("UPDATE")>
Update
<Description("MERGE")>
Merge
<Description("UPDATE STATITICS")>
UpdateStatistics
<Description("UNION")>
Union
<Description("BLOCK")>
Block
<Description("FREE SQL")>
FreeSql
<Description("COMPARE")>
Compare
<Description("COMBINE")>
Combine
<Description("START TRANSACTION")>
StartTransaction
<Description("COMMIT")>
Commit
<Description("ROLLBACK")>
Rollback
<Description("TRHOW")>
[Throw]
<Description("CHECK")>
Check
<Description("EXECUTE ACTION")>
ExecuteAction
''' <summary>
''' Its Description is the single symbol !, not a keyword.
''' </summary>
<Description("!")>
DeclareObject
<Description("LET")>
[Let]
<Description("WAIT")>
[Wait]
<Description("ASYNC")>
[Async]
<Description("WORKFLOW")>
Workflow
<Description("CSV")>
Csv

<Description("RUN")>
Run
<Description("CMD")>
Cmd

<Description("BULK")>
CreateBulk
<Description("EXECUTE BULK")>
ExecuteBulk
<Description("CHART")>
Chart

<Description("COLLECTION")>
Collection

<Description("INFO")>
INFO
End Enum
