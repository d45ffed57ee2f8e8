Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A table of the project: a CREATE TABLE, or the target of a load that creates its table.
''' </summary>
<TipoCreate(InstructionType.CreateTable)>
Public Class TableStatementInfo
    Inherits TableOrViewStatementInfo

    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)
    End Sub

    Public Sub New(file As SydadexFile, load As IEtlStatement)
        MyBase.New(file, load)
    End Sub

    ''' <summary>
    ''' The CREATE TABLE a load states (IEtlStatement.CreateTable): the statement is that CREATE TABLE.
    ''' </summary>
    Public Sub New(file As SydadexFile, create As ICreateTable)
        MyBase.New(file, CType(create, IStatement))
    End Sub

    ''' <summary>
    ''' A load names the table it creates as its target.
    ''' </summary>
    Public Overrides ReadOnly Property MainIdentifier As IIdentifier
        Get
            If TypeOf Instruccion Is IEtlStatement Then Return DirectCast(Instruccion, IEtlStatement).TargetTable
            Return MyBase.MainIdentifier
        End Get
    End Property

    Public Overrides ReadOnly Property Icon As Images16
        Get
            Return Images16.TableSql
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return "Table"
    End Function
End Class
