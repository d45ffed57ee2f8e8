''' <summary>
''' Abstract base for export instructions; it passes the instruction type up and adds a settable
''' source location.
''' </summary>
Public MustInherit Class ExportStatement
    Inherits ActionStatement
    Implements IWithSourceLocation

    Protected Sub New(t As InstructionType)
        MyBase.New(t)
    End Sub

    Public Overloads Property SourceLocation As ISharedLocation Implements IWithSourceLocation.SourceFileLocation

End Class 'ExportStatement
