' Enumerates every instruction kind, most of them carrying their statement keyword as a
' System.ComponentModel Description. Members without a value count up from Program at 0 to INFO at
' 79. CreateVirtualView and TypeDeployment sit at 1000 and 1001. Each member after them is set to
' an earlier member, so it shares that number and adds no new one. These aliases are written by
' name, so they follow their targets if the implicit members are renumbered, but any stored
' numeric value would not follow.
Imports System.ComponentModel

Public Enum InstructionType
	''' <summary>
	''' Program is 0, the default for an unset field, and it has no Description, unlike the members
	''' after it.
	''' </summary>
	Program

	<Description("IF")>
	[If]

	<Description("WHILE")>
	[While]

	<Description("BREAK")>
	[Break]

	<Description("DECLARE STRATEGY")>
	DeclareStrategy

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

       ''' <summary>
       ''' Member order alone fixes each value: eleven members come before CreateSchema, so it is 11
       ''' and CreateTable is 12.
       ''' </summary>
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

	''' <summary>
	''' CreateFunction (24) and CreateIndex (25) follow the DROP members; inserting a member
	''' anywhere above INFO would shift these and every later implicit value by one.
	''' </summary>
	<Description("CREATE FUNCTION")>
	CreateFunction

	<Description("CREATE INDEX")>
	CreateIndex

	<Description("CREATE DATABASE")>
	CreateDatabase

	<Description("CREATE LINKED SERVER")>
	CreateLinkedServer

	<Description("USE")>
	UseDatabase

	<Description("ALTER DATABASE")>
	AlterDatabase

	<Description("RETURN")>
	[Return]

	<Description("ALTER TABLE")>
	AlterTable

	<Description("ALTER TABLE CONSTRAINT")>
	AlterTableConstraint

	<Description("SET VARIABLE")>
	SetVariable

	<Description("EXECUTE")>
	ExecuteDynamic

	<Description("EXECUTE DYNAMIC")>
	ExecuteDynamicSql

	<Description("CREATE")>
	[Execute]

	<Description("EXECUTE FILES")>
	ExecuteFiles

	<Description("SAVE FILES")>
	SaveFiles

	<Description("PRINT")>
	[Print]

	<Description("DELETE")>
	Delete

	<Description("TRUNCATE")>
	Truncate

	<Description("ETL")>
	[Etl]

	<Description("LOAD")>
	Load

	<Description("INSERT")>
	Insert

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

	<Description("!")>
	DeclareObject

	<Description("LET")>
	[Let]

       <Description("WAIT")>
       [Wait]

       <Description("ASYNC")>
       [Async]

	' Members of the 014 copy of this enum, joined here.
	<Description("DROP USER")>
	DropUser

	''' <summary>
	''' DropUser above continues the count from Async (63) at 64, so DropLogin is 65 and the run
	''' ends with INFO at 79.
	''' </summary>
	<Description("DROP LOGIN")>
	DropLogin

	<Description("CREATE LOGIN")>
	CreateLogin

	<Description("CREATE USER")>
	CreateUser

	<Description("KILL")>
	Kill

	<Description("ALTER USER")>
	AlterUser

	<Description("SELECT DYNAMIC")>
	SelectDynamic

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

	' Names the ETL engine (Sydadex.Etl) reads. Each equals the type of the statements it stands for, so a
	' statement's Type matches it: a deploy phase keeps the statements of its type (DeployStepAction), a TipoCreate
	' groups them (SydadexFile). Explicit values, so the members above keep their numbers.
	<Description("CREATE VIRTUAL VIEW")>
	CreateVirtualView = 1000

	' No statement of the grammar declares a type: the phase stays, empty.
	<Description("CREATE TYPE")>
	TypeDeployment = 1001

	''' <summary>
	''' Each alias repeats the Description of the member it equals. A lookup by the text CREATE
	''' DATABASE can therefore match CreateDatabase, DATABASE and DatabaseDeployment, all valued 26,
	''' and turning 26 back into a name may return any of them.
	''' </summary>
	<Description("CREATE DATABASE")>
	DATABASE = CreateDatabase
	<Description("CREATE SCHEMA")>
	SCHEMA = CreateSchema
	<Description("CREATE FUNCTION")>
	[FUNCTION] = CreateFunction
	<Description("CREATE INDEX")>
	INDEX = CreateIndex
	<Description("DECLARE STRATEGY")>
	STRATEGY = DeclareStrategy
	''' <summary>
	''' Transact equals StartTransaction (54) and SelectStatement equals Union (49), so each
	''' compares equal to its target in any test or Select Case.
	''' </summary>
	<Description("START TRANSACTION")>
	Transact = StartTransaction
	<Description("UNION")>
	SelectStatement = Union
	<Description("CREATE DATABASE")>
	DatabaseDeployment = CreateDatabase
	<Description("CREATE SCHEMA")>
	SchemaDeployment = CreateSchema
	<Description("CREATE TABLE")>
	TableDeployment = CreateTable
	''' <summary>
	''' TableLoadDeployment is Load (43), TableCopyDeployment is Etl (42) and
	''' TableCreationDeployment is AlterTable (31).
	''' </summary>
	<Description("LOAD")>
	TableLoadDeployment = Load
	<Description("ETL")>
	TableCopyDeployment = [Etl]
	<Description("CREATE INDEX")>
	IndexDeployment = CreateIndex
	<Description("ALTER TABLE")>
	TableCreationDeployment = AlterTable
	<Description("FREE SQL")>
	RawDeployment = FreeSql
	<Description("CREATE VIEW")>
	ViewDeployment = CreateView
	<Description("INSERT")>
	DataDeployment = Insert

	' Names ValmeZo gives the instructions above.
	Create_View = CreateView
	''' <summary>
	''' Use_Database equals UseDatabase (28), and Create_View above equals CreateView (14); neither
	''' of them has a Description of its own.
	''' </summary>
	Use_Database = UseDatabase
	' A model is the procedure that loads a table (ICreateProcedure.Model): the statement of a model is its CREATE PROCEDURE.
	Model = CreateProcedure
   End Enum
