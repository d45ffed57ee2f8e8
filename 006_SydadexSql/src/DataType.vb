' Describes a column type as a TypeName plus up to two size arguments, where Arg1 defaults to 0
' and Arg2 to Nothing. It is built from a TypeName or from a dialect-specific name resolved by
' TypeName.Create. Full names and the .NET type are delegated to TypeName with the stored
' arguments. IsSameDataType needs matching type names, then compares both argument sets through
' AddArguments, and a match under either type's rules is enough.
Partial Public Class DataType

    Public Property TypeName As TypeName

    Public Property Arg1 As Integer

    Public Property Arg2 As Integer?

    Public Sub New(tn As TypeName, Optional arg1 As Integer = Nothing, Optional arg2 As Integer? = Nothing)
        Me.TypeName = tn
        Me.Arg1 = arg1
        Me.Arg2 = arg2
    End Sub

    Public Sub New(sqldialect As SqlDialect, typeName As String, Optional ByVal arg1 As Integer = Nothing, Optional arg2 As Integer? = Nothing)
        Me.TypeName = Sydadex.Sql.TypeName.Create(sqldialect, typeName)
        Me.Arg1 = arg1
        Me.Arg2 = arg2
    End Sub

    Public ReadOnly Property FullName As String
        Get
            Return Me.TypeName.SydadexFullName(Me.Arg1, Me.Arg2)
        End Get
    End Property

    Public Function DialectFullName(sqlDialect As SqlDialect) As String
        Return Me.TypeName.DialectFullName(sqlDialect, Me.Arg1, Me.Arg2)
    End Function

    Public Function IsSameDataType(otherDataType As DataType) As Boolean
        If Not Me.TypeName.IsSameTypeName(otherDataType.TypeName) Then Return False
        Return Me.TypeName.AddArguments(Me.Arg1, Me.Arg2) = Me.TypeName.AddArguments(otherDataType.Arg1, otherDataType.Arg2) OrElse otherDataType.TypeName.AddArguments(Me.Arg1, Me.Arg2) = otherDataType.TypeName.AddArguments(otherDataType.Arg1, otherDataType.Arg2)
    End Function

    Public ReadOnly Property NetType As Type
        Get
            Return Me.TypeName.NetType
        End Get
    End Property

End Class
