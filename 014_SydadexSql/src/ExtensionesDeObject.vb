' Extension methods that apply to any object: serializing values to text, rendering values as SQL
' literals for a dialect, checking and casting types, falling back when a value is Nothing,
' reading and writing properties by name, cloning, and converting. Most serialization entry points
' end in the one-argument CronoSerialize, so CreateExpression, the name=value form and CronoClone
' all produce whatever the serializer picked by ExtensionesDeType.GetSerializer produces.
' CronoClone also needs CronoSerialize and CronoDeserialize to agree on the format, and
' conversions go through ExtensionesDeType.CreateFrom.
Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeObject_Sql

#Region "Serializacion"
    <Extension()>
    Function CronoSerialize(valor As Object) As String
        ' Nothing gives Nothing, but a value for which no serializer is found gives the text NULL,
        ' so callers can tell a missing value from one that has no serializer.
        If valor Is Nothing Then Return Nothing
        ' The serializer is picked from the runtime type, not the declared one, and is also given
        ' the value itself.
        Dim serializer As ISerializer = ExtensionesDeType.GetSerializer(valor.GetType, valor)
        If serializer Is Nothing Then Return "NULL"
        Return If(serializer Is Nothing, Nothing, serializer.Serialize())
    End Function

    ''' <summary>
    ''' CronoSerialize(value) written inside a class: Visual Basic binds it to Me.CronoSerialize, so
    ''' this form takes the caller first and serializes the value.
    ''' </summary>
    <Extension()>
    Function CronoSerialize(Of TCaller)(caller As TCaller, valor As Object) As String
        Return CronoSerialize(valor)
    End Function

    <Extension()>
    Function SydadexSerialize(valor As Object) As String
        Return CronoSerialize(valor)
    End Function

    Function IsEqual(v1 As Object, v2 As Object) As Boolean
        Return SydadexConvert.IsEqual(v1, v2)
    End Function

    <Extension()>
    Function CreateExpression(valor As Object) As IExpression
        Dim codigoSql As String
        ' Nothing is turned into the literal NULL here because CronoSerialize would return Nothing
        ' for it.
        If valor Is Nothing Then
            codigoSql = "NULL"
        Else
            codigoSql = CronoSerialize(valor)
        End If
        ' The serialized text, not the object, is what becomes the expression.
        Return codigoSql.ToExpression(Nothing)
    End Function

    <Extension()>
    Friend Function CronoXmlHeader(Of T)(sdlItem As T) As String
        ' Serializamos como SDL
        Dim serializer As New SdlSerializer(sdlItem)
        ' 1. el head
        Dim sb As New Text.StringBuilder
        ' The property block sits between two lines of three dashes, and the result ends with a
        ' line break.
        sb.AppendLine("---")
        sb.AppendLine(serializer.SerializeProperties())
        sb.AppendLine("---")
        Return sb.ToString
    End Function

    <Extension()>
    Function CronoSerializeTabular(valor As Object) As String
        If valor Is Nothing Then Return Nothing
        Dim sb As New Text.StringBuilder
        ' Types that use the SDL serializer get a colon in front, so a tabular value abc becomes
        ' :abc.
        If valor.GetType.UseSdlSerializer Then sb.Append(":")
        sb.Append(valor.GetType.SerializeTabularValue(valor))
        Return sb.ToString
    End Function

    <Extension()>
    Function CronoSerializeParams(Of T)(item As Object) As String
        ' The item is serialized as if it were of type T, which is passed in explicitly rather
        ' than taken from the runtime type.
        Dim s As New SdlSerializer(item, GetType(T))
        Return s.CronoSerializeParams()
    End Function

    <Extension()>
    Friend Function CronoSerialize(nombre As String, valor As Object) As String
        If valor IsNot Nothing Then
            Dim valorSerializado As String = CronoSerialize(valor)
            If valorSerializado IsNot Nothing Then
                ' An SQL code type with empty text gives name=(). One with text gets parentheses
                ' on their own lines around the indented text. Other multi-line text that does not
                ' start with "(" moves to the next line, indented. Single-line text stays inline,
                ' as name=abc.
                If valor.GetType.IsSqlCodeType And valorSerializado.IsNullOrEmpty Then
                    valorSerializado = "()"
                ElseIf valor.GetType.IsSqlCodeType Then
                    valorSerializado = "(" & vbCrLf &
                                       valorSerializado.Tabulado & vbCrLf &
                                       ")"
                ElseIf valorSerializado.HasMultipleLines AndAlso Not valorSerializado.StartsWith("(") Then
                    valorSerializado = vbCrLf & valorSerializado.Tabulado
                End If
                Return $"{nombre.EncorchetaSiToca}={valorSerializado}"
            End If
        End If
        Return Nothing
    End Function

#End Region

    <Extension()>
    Function [Is](Of T)(obj As Object) As Boolean
        Return TypeOf obj Is T
    End Function

    <Extension()>
    Function Cast(Of T)(obj As Object) As T
        ' The return relies on Visual Basic's implicit conversion from Object, so an object that
        ' cannot become a T throws at run time; [CType] behaves the same way.
        Return obj
    End Function

    ''' <summary>Cast(Of T)(x) written inside a class (Visual Basic binds it to Me.Cast): the caller is left aside.</summary>
    <Extension()>
    Function Cast(Of T)(caller As Object, obj As Object) As T
        Return obj
    End Function

    <Extension()>
    Function [CType](Of T)(obj As Object) As T
        Return obj
    End Function

    <Extension()>
    Function [TryCast](Of T)(obj As Object) As T
        ' Unlike Cast, a value that is not a T gives the default of T instead of throwing.
        If TypeOf obj Is T Then
            Return obj
        Else
            Return Nothing
        End If
    End Function

    <Extension()>
    Function IsType(Of T)(obj As Object) As Boolean
        Return TypeOf obj Is T
    End Function

    <Extension()>
    Function IfIsNull(Of T)(obj As T, obj2 As T) As T
        ' For a non-nullable value type T, obj is never Nothing, so obj2 is never used.
        Return If(obj Is Nothing, obj2, obj)
    End Function

    ''' <summary>The value, or what the function gives when it is Nothing (the function runs only then).</summary>
    <Extension()>
    Function IfIsNull(Of T)(obj As T, getDefault As Func(Of T)) As T
        Return If(obj Is Nothing, getDefault(), obj)
    End Function

    ''' <summary>
    ''' IfIsNull(a, b) written inside a class: Visual Basic binds it to Me.IfIsNull(a, b), so these
    ''' forms take the caller first and leave it aside.
    ''' </summary>
    <Extension()>
    Function IfIsNull(Of TCaller, T)(caller As TCaller, obj As T, obj2 As T) As T
        Return If(obj Is Nothing, obj2, obj)
    End Function

    <Extension()>
    Function IfIsNull(Of TCaller, T)(caller As TCaller, obj As T, getDefault As Func(Of T)) As T
        Return If(obj Is Nothing, getDefault(), obj)
    End Function

#Region "Propiedades"

    <Extension()>
    Sub SetProperty(instance As Object, propertyName As String, value As Object)
        ' The property is looked up on the runtime type, so members declared only on a derived
        ' class can be reached through a base-typed reference.
        instance.GetType.GetPropertyByName(propertyName).Set(instance, value)
    End Sub

    <Extension()>
    Function GetProperty(instance As Object, propertyName As String) As Object
        Return instance.GetType.GetPropertyByName(propertyName).GetValue(instance)
    End Function

#End Region

    <Extension()>
    Function SqlSerialize(valor As Object, dialect As SqlDialect) As String
        If valor Is Nothing Then Return Nothing
        ' DBNull becomes the SQL literal NULL, while Nothing gives no text at all.
        If valor Is DBNull.Value Then Return "NULL"

        Dim valorConstante As ConstantValue
        ' Byte arrays become a hexadecimal literal: bytes 1 and 171 give 01-AB from BitConverter,
        ' and with the dashes removed that is 0x01AB.
        If TypeOf valor Is Byte() Then
            Dim array As Byte() = DirectCast(valor, Byte())
            ' Formateamos como hexadecimal
            Return "0x" & BitConverter.ToString(valor).Replace("-", "")
        End If
        ' Integer is tested before Maths.IsNumeric, so Integer values become IntegerValue rather
        ' than FloatValue. Other values Maths.IsNumeric accepts become FloatValue, and any other
        ' type throws NotImplementedException.
        If TypeOf valor Is String Then
            valorConstante = New StringValue(valor)
        ElseIf TypeOf valor Is Integer Then
            valorConstante = New IntegerValue(valor)
        ElseIf TypeOf valor Is Date Then
            valorConstante = New DateValue(CDate(valor))
        ElseIf TypeOf valor Is Boolean Then
            valorConstante = New BooleanValue(CBool(valor))
        ElseIf Maths.IsNumeric(valor) Then
            valorConstante = New FloatValue(valor)
        Else
            Throw New NotImplementedException()
        End If
        ' The dialect decides the final text of the literal.
        Return valorConstante.CodeSql(dialect)
    End Function

    <Extension()>
    Function ToExpression(Of T)(expr As Object) As IExpression(Of T)
        ' The open generic IExpression type is closed over T, and CreateFrom then builds an
        ' instance of it from expr.
        Dim valueType As Type = ExtensionesDeType.MakeSpecificType(Of T)(GetType(IExpression(Of )))
        Return CType(ExtensionesDeType.CreateFrom(valueType, expr, Nothing), IExpression(Of T))
    End Function

    ''' <summary>Gives the item a new identity (a new Guid).</summary>
    <Extension()>
    Sub SetNewGuid(item As IIdentificable)
        item.Guid = System.Guid.NewGuid.ToString
    End Sub

#Region "Clonacion"

    <Extension()>
    Function CronoClone(Of T)(obj As T) As T
        If obj Is Nothing Then Return Nothing
        ' The clone is a serialize and deserialize round trip, so only what the serializer writes
        ' is carried over. An identifiable clone gets a fresh Guid so that it does not share the
        ' original's identity.
        Dim s = CronoSerialize(obj)
        Dim clon = s.CronoDeserialize(Of T)
        If clon.[Is](Of IIdentificable) Then clon.Cast(Of IIdentificable).SetNewGuid()
        Return clon
    End Function

#End Region

    <Extension()>
    Function ConvertTo(Of T)(obj As Object, Optional baseDirectory As GenericPathString = Nothing) As T
        Return CType(ExtensionesDeType.CreateFrom(GetType(T), obj, baseDirectory), T)
    End Function

    <Extension()>
    Function TryConvertTo(Of T)(obj As Object) As T
        ' Nothing is handed to [Try] as the fallback result for when the conversion fails.
        Return [Try](Function() ConvertTo(Of T)(obj, Nothing), Nothing)
    End Function

    <Extension()>
    Function ToBoolean(obj As Object) As Boolean
        ' Strings count as true unless IsNullOrEmpty, so "0" and "False" are true. Numbers are
        ' true when nonzero after CDbl, and any other non-null object is true.
        If TypeOf obj Is Boolean Then Return obj
        If obj Is Nothing Then Return False
        If obj Is DBNull.Value Then Return False
        If TypeOf obj Is String Then Return Not obj.ToString.IsNullOrEmpty
        If obj.GetType.IsNumericType Then Return CDbl(obj) <> 0
        Return True
    End Function

    <Extension()>
    Function IsIn(Of T)(item As T, items As IEnumerable(Of T)) As Boolean
        Return items.Contains(item)
    End Function

    <Extension()>
    Function IsIn(Of T)(item As T, ParamArray items As T()) As Boolean
        Return items.Contains(item)
    End Function

    <Extension()>
    Function Attach(Of T)(enumerable As IEnumerable(Of T), item As T) As List(Of T)
        ' EmptyIfNull lets a Nothing sequence give a one-item list, and the result is always a new
        ' list.
        Return enumerable.EmptyIfNull.Concat({item}).ToList
    End Function

    <Extension()>
    Function Depth(dir As IO.DirectoryInfo) As Integer
        ' Only backslashes are counted. C:\a\b\ is trimmed to C:\a\b, which splits into 3 parts
        ' and gives depth 2, and the drive root C:\ gives 0.
        Return dir.FullName.TrimEnd("\"c).Split("\"c).Count - 1
    End Function

End Module
