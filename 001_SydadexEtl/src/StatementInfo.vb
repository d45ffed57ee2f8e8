Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' One statement of a project file, as the project lists it. SydadexFile builds each kind through
''' reflection from its TipoCreate attribute and its (SydadexFile, IStatement) constructor.
''' </summary>
Public MustInherit Class StatementInfo

    Public Sub New(file As SydadexFile, instruccion As IStatement)
        Me.SydadexFile = file
        Me.Instruccion = instruccion
    End Sub

    Public ReadOnly Property SydadexFile As SydadexFile
    Public ReadOnly Property Instruccion As IStatement

    Public ReadOnly Property Project As Proyecto
        Get
            Return SydadexFile?.Project
        End Get
    End Property

    Public Overridable ReadOnly Property MainIdentifier As IIdentifier
        Get
            Return Instruccion?.MainIdentifier
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return MainIdentifier?.FullName
        End Get
    End Property

    ''' <summary>
    ''' The name in one case, so names that differ only in case compare and group as one.
    ''' </summary>
    Public ReadOnly Property NameInvariant As String
        Get
            Return Name?.ToLowerInvariant
        End Get
    End Property

    ''' <summary>
    ''' Where the statement starts in its file.
    ''' </summary>
    Public ReadOnly Property TextPosition As TextPosition
        Get
            Return Instruccion?.StatmentTextPosition
        End Get
    End Property

    Public Function NameToIdentifier() As IIdentifier
        Return Name.ToIdentifier
    End Function

    Public ReadOnly Property Type As String
        Get
            Return GetInstructionType()
        End Get
    End Property

    Public Overridable ReadOnly Property Icon As Images16
        Get
            Return Images16.Document
        End Get
    End Property

    Public MustOverride Function GetInstructionType() As String

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
