Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A view that exists only for the engine (CREATE VIRTUAL VIEW): it is never deployed.
''' </summary>
<TipoCreate(InstructionType.CreateVirtualView)>
Public Class VirtualViewStatementInfo
    Inherits TableOrViewStatementInfo

    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)
    End Sub

    Public Overrides ReadOnly Property Icon As Images16
        Get
            Return Images16.DatabaseView
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.VirtualView
    End Function
End Class
