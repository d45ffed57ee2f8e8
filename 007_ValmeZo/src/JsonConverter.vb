' Gives static access to a single IJsonConverter for converting DataTables and dictionaries to
' JSON and JSON back to dictionaries or objects. Each shared method forwards to the same instance,
' which is created when the class is first used.
Imports System.Data
Imports Sydadex.Sql

Public MustInherit Class JsonConverter
    Implements IStatic

    ''' <summary>
    ''' Set once by the shared initializer, which creates the concrete type registered for
    ''' IJsonConverter with Nothing as its argument; if this fails, every use of JsonConverter
    ''' throws TypeInitializationException.
    ''' </summary>
    Private Shared _Converter As IJsonConverter = CType(Sydadex.Sql.ExtensionesDeType.Create(Sydadex.Sql.ExtensionesDeType.ConcreteType(GetType(IJsonConverter)), Nothing), IJsonConverter)

    Shared ReadOnly Property Converter As IJsonConverter
        Get
            Return _Converter
        End Get
    End Property

    Public Shared Function Convert(dt As DataTable) As String
        Return Converter.Convert(dt)
    End Function
    Public Shared Function Convert(dic As System.Collections.IDictionary) As String
        Return Converter.Convert(dic)
    End Function
    Public Shared Function Convert(json As String) As StringDictionary(Of Object)
        Return Converter.Convert(json)
    End Function

    Public Shared Function Deserialize(json As String) As Object
        Return Converter.Deserialize(json)
    End Function

    Public Shared Function JsonSerialize(obj As Object) As String
        Return Converter.Serialize(obj)
    End Function
End Class

''' <summary>
''' Defines the contract that JsonConverter forwards to; the argument type picks which Convert
''' overload runs.
''' </summary>
Public Interface IJsonConverter
    Function Convert(dt As DataTable) As String
    Function Convert(dic As System.Collections.IDictionary) As String
    Function Convert(json As String) As StringDictionary(Of Object)

    Function Serialize(obj As Object) As String
    Function Deserialize(json As String) As Object
End Interface
