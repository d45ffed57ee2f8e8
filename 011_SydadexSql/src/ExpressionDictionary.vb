''' <summary>
''' Colección de expresiones
''' </summary>
Public Class ExpressionDictionary
	Inherits StringDictionary(Of IExpression)
	Implements IExpression, IEvaluable

	Public Property BaseDirectory As GenericPathString
	''' <summary>
	''' Referencia al catálogo al cual pertenece esta expresión
	''' </summary>
	''' <returns></returns>
	Public Property Catalog As ICatalog

	Public Sub New()
	End Sub

	Public Sub New(ByVal dic As StringDictionary(Of IExpression))
		For Each par In dic : Me.Add(par.Key, par.Value) : Next
	End Sub

	''' <summary>
	''' Deserializa la primera instrucción RenreVo en el objeto de tipo T pasado
	''' </summary>
	''' <typeparam name="T"></typeparam>
	''' <returns></returns>
	Public Function SydadexDeserialize(Of T)() As T
		Return Me.SydadexDeserializeOf(GetType(T))
	End Function

	''' <summary>
	''' The type needs a public parameterless constructor, or an SydadexException is thrown.
	''' Keys that match no property are ignored. Each value is converted to the property type
	''' with no base directory.
	''' </summary>
	Friend Function SydadexDeserializeOf(tipo As Type) As Object
		Dim ctor = tipo.GetConstructor(New Type() {})
		If ctor Is Nothing Then
			Throw New SydadexException(String.Format("No se ha encontrado constructor de {0}", tipo.ToString))
		End If
		Dim instance = ctor.Invoke(Nothing)
		For Each key In Me.Keys
			Dim pi As Reflection.PropertyInfo = tipo.GetPropertyByName(key)
			If pi IsNot Nothing Then
				Dim expression = Me(key)
				Dim value = pi.PropertyType.CreateFrom(expression, Nothing)
				pi.SetValue(instance, value, Nothing)
			End If
		Next
		Return instance
	End Function
	''' <summary>
	''' Cambia los 'deposita 2 en cuenta where nombre=dep_n1' a 'Deposita 2 en cuenta where nombre=@dep_n1'
	''' </summary>
	''' <param name="RenreVo"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ApplyValues(ByVal renreVo As String) As String
		Dim instruccion = renreVo.ParseScript
		Return Me.ApplyValues(instruccion.Items)
	End Function
	Public Function ApplyValues(ByVal instrucciones As IEnumerable(Of IInstruccion)) As String
		' Each instruction is rendered on its own, and the results are joined with a blank
		' line (two CRLF) between them.
		Dim codes = instrucciones.Select(Function(i) Me.ApplyValues(i))
		Return String.Join(vbCrLf & vbCrLf, codes)
	End Function
	Friend Function ApplyValues(ByVal instruccion As IInstruccion) As String
		Return Me.ApplyValues(TryCast(instruccion, ScriptNode))
	End Function
	Public Function ApplyValues(node As ScriptNode) As String
		If node Is Nothing Then Throw New NotImplementedException
		' Values are filled in because this dictionary is passed as the config's Dictionary
		' while the node renders as RenreVo.
		Dim config As New Config With {.OutputType = CodeType.RenreVo, .Dictionary = Me}
		Return node.Code(config)
	End Function

#If Not codedom Then
	Friend Function SerializeValueOf(columnName As String, config As Config) As String
		' A name that is present but holds Nothing renders as NULL. A name that is absent
		' throws.
		columnName = columnName.Desencorcheta
		If Me.ContainsVariable(columnName) Then
			Dim value = Me.ItemVariable(columnName)
			If value Is Nothing Then
				Return "NULL"
			End If
			Dim expr = value.ToExpressionPropia
			Return CType(expr.Code(config), String)
		Else
			Throw New SydadexException(String.Format("La tabla no tiene la columna '{0}'", columnName))
		End If
	End Function

	''' <summary>
	''' Obtiene el valor de una variable.
	''' Si la variable no se encuentra dentro del diccionario el resultado es 'Nothing'
	''' </summary>
	''' <param name="variableName">Nombre de la variable sin arroba. En el caso de tener arroba, se ignora</param>
	''' <returns>Si la variable existe devolverá su valor, de lo contrario devolverá [Nothing]</returns>
	''' <remarks></remarks>
	Public Function ItemVariable(variableName As String) As IExpression
		If Me.ContainsVariable(variableName) Then
			' A leading @ on the argument is ignored. The key is tried first without @ and
			' then with it, so "x" and "@x" both find a stored "@x".
			variableName = variableName.TrimStart("@"c).Desencorcheta
			If Me.ContainsKey(variableName) Then
				Return Me(variableName)
			ElseIf Me.ContainsKey("@" & variableName) Then
				Return Me("@" & variableName)
			End If
		End If
		Return Nothing
	End Function
	''' <summary>
	''' Determina si exite en el diccionario una variable determinada. El nombre de la varible 
	''' </summary>
	''' <param name="variableName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ContainsVariable(variableName As String) As Boolean
		' Nothing returns False instead of throwing.
		If variableName Is Nothing Then Return False
		variableName = variableName.TrimStart("@"c).Desencorcheta
		Return Me.ContainsKey(variableName) Or Me.ContainsKey("@" & variableName)
	End Function

	Public Function RenreVo() As String Implements IExpression.RenreVo
		Return Me.SydadexSerialize
	End Function

	Public ReadOnly Property SydadexXmlHeader As String
		Get
			' Each entry becomes one line of the form key=value, with trailing whitespace
			' trimmed.
			Dim lst = (From i In Me
							 Select String.Format("{0}={1}", i.Key.EncorchetaSiToca, i.Value.SydadexSerialize).TrimEndWhitespaces).ToList
			Return String.Join(vbCrLf, lst)
		End Get
	End Property

	''' <summary>
	''' The copy is shallow: the clone shares the same IExpression instances.
	''' </summary>
	Public Function Clone() As ExpressionDictionary
		Dim clon As New ExpressionDictionary
		For Each key In Me.Keys
			clon.Add(key, Me(key))
		Next
		Return clon
	End Function

#End If

	''' <summary>
	''' Unlike Dictionary.Evaluate, this returns a StringDictionary(Of Object) and not an
	''' ExpressionDictionary.
	''' </summary>
	Friend Function Evaluate(ByVal config As Config) As Object
		Dim dic As New StringDictionary(Of Object)
		For Each key In Me.Keys
			Dim item = Me(key).Evaluate(config)
			dic.Add(key, item)
		Next
		Return dic
	End Function
	Private Function IEvaluable_Evaluate(config As Config) As Object Implements IEvaluable.Evaluate
		Return Me.Evaluate(config)
	End Function

	Public Function GetItem(Of T)(name As String, baseDirectory As GenericPathString) As T
		Dim value As T = GetItem(name, GetType(T))
		' The converted object may come from the cache, so setting BaseDirectory here also
		' changes the object that later calls receive.
		If TypeOf value Is IBaseDirectory Then
			value.[CType](Of IBaseDirectory).BaseDirectory = baseDirectory
		End If
		Return value
	End Function
	Public Function GetItem(Of T)(name As String) As T
		Return Me.GetItem(name, GetType(T))
	End Function

	''' <summary>
	''' Conversion results are keyed by the expression. If a key is given a new expression, it
	''' is converted again.
	''' </summary>
	Private ReadOnly DicAlreadyConvertedExpression As New Dictionary(Of IExpression, Object)
	Public Function GetItem(name As String, type As Type) As Object
		' A missing key and a key holding Nothing both return Nothing.
		If Me.ContainsKey(name) Then
			Dim expression = Me(name)
			If expression Is Nothing Then
				Return expression
			Else
				Dim ob = DicAlreadyConvertedExpression.GetIfExists(expression)
				' A cached object is reused only if it fits the requested type. Otherwise a
				' fresh conversion replaces it in the cache.
				If ob IsNot Nothing AndAlso type.IsAssignableFrom(ob.GetType) Then
					Return ob
				End If
				ob = type.CreateFrom(expression, BaseDirectory)
				' Nothing results are not cached, so they are converted again on every call.
				If ob IsNot Nothing Then
					DicAlreadyConvertedExpression.AddOrUpdateItem(expression, ob)
				End If
				Return ob
			End If
		End If
		Return Nothing
	End Function
	Public Sub SetItem(Of T)(key As String, value As T)
		Dim ex As IExpression = value.ConvertTo(Of IExpression)(Nothing)
		Me.AddOrUpdate(key, ex)
	End Sub
	Public Sub SetItemOrNull(Of T)(key As String, value As T)
		' Nothing is stored as DBNull.Value converted to an expression, so the key stays
		' present.
		If value Is Nothing Then
			SetItem(key, DBNull.Value)
		Else
			SetItem(key, value)
		End If
	End Sub
End Class

''' <summary>
''' Las expresión de Sql permiten guardar la expresión de un valor o el valor en si. Si se ponen ambos simultáneamente 
''' </summary>
''' <typeparam name="T"></typeparam>
''' <remarks></remarks>
Class ExpressionOfValue(Of T)
	Implements IExpression(Of T), IEvaluable


	Public Property Value As T Implements IExpression(Of T).Value
		Get
			Return _Value
		End Get
		Set(ByVal value As T)
			' A non-Nothing value clears Expression. Setting Expression never clears Value.
			_Value = value
			If value IsNot Nothing Then
				Me.Expression = Nothing
			End If
		End Set
	End Property
	Public Property Expression As IExpression Implements IExpressionOfValue.Expression
	Private Property ObjectValue As Object Implements IExpressionOfValue.ObjectValue
		Get
			Return Me.Value
		End Get
		Set(value As Object)
			Me.Value = value
		End Set
	End Property

	Public Sub New()
	End Sub
	Public Sub New(ByVal value As T)
		Me.Value = value
	End Sub
	Public Sub New(ByVal expr As IExpression)
		Me.Expression = expr
	End Sub


	Public Overrides Function ToString() As String
		' Expression takes precedence over Value. With neither set, the text is NULL.
		If Me.Expression IsNot Nothing Then
			Return Me.Expression.SydadexSerialize
		ElseIf Me.Value IsNot Nothing Then
			Return Me.Value.SydadexSerialize
		Else
			Return "NULL"
		End If
	End Function


	' ********************************************
#If Not codedom Then
	''' <summary>
	''' Referencia al catálogo al cual pertenece esta expresión
	''' </summary>
	''' <returns></returns>
	Public Property Catalog As ICatalog
	Private _Value As T

	Public Function RenreVo() As String Implements IExpression.RenreVo
		If Me.Expression IsNot Nothing Then
			Return Me.Expression.RenreVo
		Else
			Return Me.Value.SydadexSerialize.ToExpression(Nothing).RenreVo
		End If
	End Function
#End If
	Public Function Evaluate(ByVal config As Config) As Object Implements IEvaluable.Evaluate
		' Same precedence as ToString: Expression is used when set, otherwise the stored
		' Value.
		If Me.Expression IsNot Nothing Then
			Return Me.Expression.Evaluate(config)
		Else
			Return Me.Value
		End If
	End Function
End Class
