Imports System.Runtime.CompilerServices

Partial Public Class TypeName
    ''' <summary>How many arguments the type takes: 1 a length, 2 a precision and a scale, 0 none (or unknown).</summary>
    Friend ReadOnly Property ArgumentsCount As Integer
        Get
            Return If(Info?.Arguments, 0)
        End Get
    End Property

    ''' <summary>The type name Create gives: a text type with a length is a VarcharTypeName, a name of no known type an UndefinedTypeName.</summary>
    Private Shared Function Created(tipo As TypeInfo, nombre As String) As TypeName
        If tipo Is Nothing Then Return New UndefinedTypeName(nombre)
        If tipo.NetType Is GetType(String) AndAlso tipo.Arguments = 1 Then Return New VarcharTypeName(tipo.Name)
        Return New TypeName(tipo.Name)
    End Function
End Class

''' <summary>A text type with a length (char, varchar, nchar, nvarchar...): ValmeZo adds its collation to such columns.</summary>
Public Class VarcharTypeName
    Inherits TypeName
    Public Sub New(nombre As String)
        MyBase.New(nombre)
    End Sub
End Class

''' <summary>A type name that is none of the known types (kept as written): its columns are not compared by type.</summary>
Public Class UndefinedTypeName
    Inherits TypeName
    Public Sub New(nombre As String)
        MyBase.New(nombre)
    End Sub
End Class

Public Module ExtensionesDeDataTypeForValmeZo

    ''' <summary>
    ''' The data type a type name stands for in the dialect: "varchar(50)", "decimal(10,2)", or a bare
    ''' name with its length (for text types; -1 is max) or its precision and scale given apart, as the
    ''' schema views of a database give them.
    ''' </summary>
    <Extension> Public Function ToDataType(typeName As String, Optional dialect As SqlDialect = SqlDialect.SQLServer,
                                           Optional maxLength As Integer = 0, Optional precision As Integer = 0, Optional scale As Integer = 0) As DataType
        If String.IsNullOrWhiteSpace(typeName) Then Return Nothing
        Dim text = typeName.Trim
        Dim open = text.IndexOf("("c)
        If open > 0 AndAlso text.EndsWith(")") Then
            Dim args = text.Substring(open + 1, text.Length - open - 2).Split(","c).Select(Function(a) a.Trim).ToList
            Dim arg1 = If(args(0).Equals("max", StringComparison.OrdinalIgnoreCase), -1, Integer.Parse(args(0)))
            Dim arg2 As Integer? = If(args.Count > 1, Integer.Parse(args(1)), CType(Nothing, Integer?))
            Return New DataType(dialect, text.Substring(0, open).Trim, arg1, arg2)
        End If
        Dim result As New DataType(dialect, text)
        Select Case result.TypeName.ArgumentsCount
            Case 1
                result.Arg1 = maxLength
            Case 2
                result.Arg1 = precision
                result.Arg2 = scale
        End Select
        Return result
    End Function

End Module
