' Wraps a SQL expression value, which can be a constant, business item, query, predicate or nested
' expression, and resolves its catalog and parameter context through a chain of parent
' expressions. Setting Value reduces nested expressions to their simplest form, clears the cached
' business item, and raises PropertyChanged and then ExpressionChanged. Changing the catalog
' pushes it down into the wrapped value and raises CatalogoCambiado. Guard flags stop re-entrant
' catalog changes and hold back ExpressionChanged while an update runs. A JSON converter factory
' writes enums as strings, using EnumMember values where present, lower case for the database
' enums and kebab-case for all others.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports ValmeZo.Model
Imports Sydadex.Sql

Public Class SydadexExpression
  Inherits Common.Model.NotifyPropertyChanged
  Implements Sql.IExpression, IExpressionParent, Sql.ISqlReadable

  Public Event CatalogoCambiado As EventHandler Implements Sql.IExpression.CatalogoCambiado

  Public Property ParentExpression As IExpressionParent
    Set(newParent As IExpressionParent)
      _ParentExpression = newParent
      ' Re-applies the current Catalog, which may now come from the new parent, so that the
      ' wrapped value picks it up.
      If RecalculateCatalogOnParentChanged Then
        ChangeCatalog(Catalog)
      End If
    End Set
    Get
      Return _ParentExpression
    End Get
  End Property
  Private _ParentExpression As IExpressionParent

  ''' <summary>
  ''' Subclasses like BusinessItemAttributeExpression need to update the catalog when the parent changes
  ''' since the expression catalog comes from the ParentExpression
  ''' </summary>
  ''' <returns></returns>
  Protected Overridable ReadOnly Property RecalculateCatalogOnParentChanged As Boolean
    Get
      ' Only expression or business item values get their catalog re-applied, and only while
      ' catalog lookup is enabled.
      Return UsesCatalog AndAlso (TypeOf Value Is IExpression OrElse TypeOf Value Is IBusinessItem)
    End Get
  End Property

  Public Overridable ReadOnly Property BusinessItem As ICommonBusinessItem
    Get
      ' The result is cached, including Nothing, until Value or the catalog changes; an expression
      ' that is not itself a business item is re-parsed from its RenreVo text against the catalog
      ' to find one.
      If Not _IsBusinessItemAlreadyCalculated Then
        _CalcultatedBusinessItem = TryCast(Value, ICommonBusinessItem)
        If _CalcultatedBusinessItem Is Nothing AndAlso Value IsNot Nothing AndAlso TypeOf Value Is IExpression AndAlso Catalog IsNot Nothing AndAlso Not CType(Value, IExpression).RenreVo.IsNullOrEmpty Then
          _CalcultatedBusinessItem = DirectCast(CType(Value, IExpression).RenreVo.ToExpression(Catalog)?.BusinessItem, ICommonBusinessItem)
        End If
        _IsBusinessItemAlreadyCalculated = True
      End If
      Return _CalcultatedBusinessItem
    End Get
  End Property
  Private _CalcultatedBusinessItem As ICommonBusinessItem
  Private _IsBusinessItemAlreadyCalculated As Boolean

  Protected _IsChangingCatalog As Boolean

  ''' <summary>
  ''' Se utiliza cuando cambia el Catalogo en el padre
  ''' </summary>
  ''' <param name="newCatalog"></param>
  Public Sub ChangeCatalog(newCatalog As ICommonCatalog)
    ' Re-entrancy guard: the Catalog setter calls back into this method, so without the flag,
    ' setting the catalog from ProcessNewCatalog would recurse without end.
    If _IsChangingCatalog Then Return
    _IsChangingCatalog = True
    ProcessNewCatalog(newCatalog)
    ' The cached business item was resolved against the old catalog, so it is cleared and resolved
    ' again on next use.
    _CalcultatedBusinessItem = Nothing
    _IsBusinessItemAlreadyCalculated = False
    _IsChangingCatalog = False
  End Sub

  Protected Overridable Sub ProcessNewCatalog(newCatalog As ICommonCatalog)
    ' A stored catalog that differs from the new one is replaced; otherwise the new one is adopted
    ' only when a catalog is already visible or the value is a non-constant expression.
    If _Catalog IsNot Nothing AndAlso newCatalog IsNot _Catalog Then
      Catalog = newCatalog
    End If
    If Catalog IsNot Nothing OrElse (TypeOf Value Is IExpression AndAlso Not CType(Value, IExpression).IsConstant) Then
      If Catalog IsNot newCatalog Then
        Catalog = newCatalog
      End If
    End If
  End Sub

  Public ReadOnly Property IsSelectAll As Boolean
    Get
      If TypeOf Value Is IExpression Then
        Return Me.Cast(Of IExpression).IsSelectAll
      Else
        ' A non-expression value matches only when it is the same object as the SelectAll.Value
        ' sentinel.
        Return Value Is SelectAll.Value
      End If
    End Get
  End Property

  Public Property UsesCatalog As Boolean
  Public Overridable Property Catalog As ICommonCatalog Implements IExpressionParent.Catalog
    Get
      ' With UsesCatalog off, no catalog is visible at all; otherwise a stored catalog wins over
      ' the one inherited through ParentExpression.
      If Not UsesCatalog Then
        Return Nothing
      ElseIf _Catalog IsNot Nothing Then
        Return _Catalog
      Else
        Return ParentExpression?.Catalog
      End If
    End Get
    Set(newCatalog As ICommonCatalog)
      ' The catalog is stored before propagation; the nested set made by ProcessNewCatalog is
      ' absorbed by the guard in ChangeCatalog.
      _Catalog = newCatalog
      ChangeCatalog(newCatalog)
    End Set
  End Property
  Private _Catalog As ICommonCatalog
  Private Property SqlCatalog As ICatalog Implements Sql.IExpression.Catalog
    Get
      ' The Sql-facing catalog comes from the wrapped value, except for predicates, which report
      ' their own resolved Catalog.
      If TypeOf Me Is PredicateBase Then
        Return Catalog
      ElseIf TypeOf Value Is IExpression Then
        Return CType(Value, IExpression).Catalog
      ElseIf TypeOf Value Is ICommonBusinessItem Then
        Return CType(Value, ICommonBusinessItem).Catalog
      End If
      Return Nothing
    End Get
    Set(newCatalog As ICatalog)
      ' Skips the push when the value is this same object. A SydadexExpression or Query value
      ' takes the catalog in place, while any other expression or business item is rebuilt by
      ' parsing this expression's RenreVoWithGuids text against the new catalog.
      If CType(Value, Object) IsNot Me Then

        If TypeOf Value Is SydadexExpression Then
          CType(Value, SydadexExpression).ChangeCatalog(DirectCast(newCatalog, ICommonCatalog))
        ElseIf TypeOf Value Is Query Then
          CType(Value, Query).Catalog = DirectCast(newCatalog, ICommonCatalog)
        ElseIf TypeOf Value Is IExpression OrElse TypeOf Value Is ICommonBusinessItem Then
          Value = CType(Me, IExpression).RenreVoWithGuids.ToExpression(newCatalog)
        End If
      End If
      ' Raised whether or not the wrapped value was changed.
      RaiseEvent CatalogoCambiado(Me, EventArgs.Empty)
    End Set
  End Property
  Public Sub New()
    UsesCatalog = True
  End Sub
  Public Sub New(initialValue As Object)
    UsesCatalog = True
    Me.Value = initialValue
  End Sub
  Private _ParameterDependent As IParameterDependent
  Public Property ParameterDependent As IParameterDependent Implements IExpressionParent.ParameterDependent
    Get
      ' A locally set dependent wins; otherwise it is inherited up the parent chain, which gives
      ' Nothing at the root.
      If _ParameterDependent IsNot Nothing Then Return _ParameterDependent
      Return ParentExpression?.ParameterDependent
    End Get
    Set(newDependent As IParameterDependent)
      _ParameterDependent = newDependent
    End Set
  End Property
  Public Event ExpressionChanged(sender As SydadexExpression)

  Protected UpdatingValue As Boolean
  Public Property Value As Object
    Get
      Return _Value
    End Get
    Set(newValue As Object)
      ' UpdatingValue holds back ExpressionChanged while the set runs, including from
      ' PropertyChanged handlers, so it fires once at the end.
      UpdatingValue = True

      ' Subclasses can transform the incoming value before it is stored.
      newValue = ProcessNewValue(newValue)

      ' Non-expressions and predicates are stored as they are; other expressions are reduced: a
      ' constant to its value, a business item to the item, select-all to the SelectAll sentinel,
      ' a null to DBNull.Value, and anything else is kept as the expression.
      If Not TypeOf newValue Is IExpression Then
        _Value = newValue
      ElseIf TypeOf newValue Is PredicateBase Then
        _Value = newValue
      Else
        Dim expression = TryCast(newValue, IExpression)
        If expression.IsConstant Then
          _Value = expression.GetExpressionValue
        ElseIf expression.IsBusinessItem Then
          _Value = expression.BusinessItem
        ElseIf expression.IsSelectAll Then
          _Value = SelectAll.Value
        ElseIf expression.IsNull Then
          _Value = DBNull.Value
        Else
          _Value = expression
        End If
      End If
      ' The cached business item depends on Value, so it is invalidated.
      _CalcultatedBusinessItem = Nothing
      _IsBusinessItemAlreadyCalculated = False
      RaisePropertyChanged("Value")
      UpdatingValue = False

      ' Raised after UpdatingValue is cleared so that it is not suppressed, but it still stays
      ' quiet while a catalog change is in progress.
      RaiseExpressionChanged()
    End Set
  End Property
  Private _Value As Object
  Protected Overridable Function ProcessNewValue(newValue As Object) As Object
    Return newValue
  End Function

  Public ReadOnly Property ValueIsQuery As Boolean
    Get
      Return TypeOf Value Is Query
    End Get
  End Property

  Public Function FindEngineContext() As EngineContext
    Dim dep = ParameterDependent
    If dep Is Nothing Then Return Nothing
    Return dep.EngineContext
  End Function

  Public Overridable Function RenreVo() As String Implements Sydadex.Sql.IExpression.RenreVo
    ' Renders the stored value in SQL text form.
    Return ExtensionesGenerales.ObjectToSqlFormat(Value)
  End Function
  Public Overridable Function ToReadableString(Optional localized As Boolean = True) As String Implements Sql.ISqlReadable.ToReadableString
    ' Order of preference: the business item's short name for the current catalog, then the
    ' expression text without guids, then ToString, and an empty string for Nothing.
    If BusinessItem IsNot Nothing Then
      Return BusinessItem.GetValidShortName(Catalog, localized)
    ElseIf TypeOf Value Is Sydadex.Sql.IExpression Then
      Return CType(Value, IExpression).RenreVoWithoutGuids
    ElseIf Value IsNot Nothing Then
      Return Value.ToString()
    End If
    Return String.Empty
  End Function

  Public Overridable Function ToShortReadableString(Optional localized As Boolean = True) As String Implements Sql.ISqlReadable.ToShortReadableString
    Return ToReadableString(localized)
  End Function
  ''' <summary>
  ''' Has the EventHandler signature, so it can be attached to other objects' events to forward them
  ''' as ExpressionChanged.
  ''' </summary>
  Protected Overridable Sub RaiseExpressionChanged(sender As Object, e As EventArgs)
    RaiseExpressionChanged()
  End Sub
  Protected Overridable Sub RaiseExpressionChanged()
    ' Quiet while the value is being set or the catalog is changing, so nested changes do not
    ' raise events of their own.
    If UpdatingValue OrElse _IsChangingCatalog Then Return
    RaiseEvent ExpressionChanged(Me)
  End Sub

  Public Overrides Function ToString() As String
    Return ToReadableString()
  End Function
End Class


Public Class SydadexJsonEnumConverter
  Inherits System.Text.Json.Serialization.JsonConverterFactory

  Private Class EnumNamingPolicy
    Inherits Text.Json.JsonNamingPolicy

    Private ReadOnly _enumType As Type
    Private ReadOnly _basePolicy As Text.Json.JsonNamingPolicy

    Public Sub New(enumType As Type, basePolicy As Text.Json.JsonNamingPolicy)
      _enumType = enumType
      _basePolicy = basePolicy
    End Sub

    Public Overrides Function ConvertName(name As String) As String
      Dim attr As Runtime.Serialization.EnumMemberAttribute

      ' GetField returns Nothing for a name that is not a field, and then the base policy is used.
      attr = _enumType.GetField(name)?.GetAttribute(Of Runtime.Serialization.EnumMemberAttribute)()

      If attr?.Value IsNot Nothing Then Return attr.Value
      Return _basePolicy.ConvertName(name)
    End Function
  End Class

  Private Class LowerCaseNamingPolicy
    Inherits Text.Json.JsonNamingPolicy

    Public Overrides Function ConvertName(name As String) As String
      Return name.ToLowerInvariant()
    End Function
  End Class

  Private Shared ReadOnly DatabaseEnums As Type() = {GetType(SqlDialect), GetType(DataProviderType)}
  Private Shared ReadOnly LowerCasePolicy As New LowerCaseNamingPolicy

  Public Shared Function NamingPolicy(enumType As Type) As Text.Json.JsonNamingPolicy
    Dim basePolicy As JsonNamingPolicy

    ' SqlDialect and DataProviderType are written in plain lower case, e.g. a member MyValue
    ' becomes "myvalue", while other enums use kebab-case, giving "my-value".
    basePolicy = If(DatabaseEnums.Contains(enumType), LowerCasePolicy, Text.Json.JsonNamingPolicy.KebabCaseLower)
    Return New EnumNamingPolicy(enumType, basePolicy)
  End Function

  Public Shared Function MemberName(enumType As Type, name As String) As String
    ' Gives the same JSON text for one member that the converter writes.
    Return NamingPolicy(enumType).ConvertName(name)
  End Function

  Public Overrides Function CanConvert(typeToConvert As Type) As Boolean
    Return typeToConvert.IsEnum
  End Function
  Public Overrides Function CreateConverter(typeToConvert As Type, options As Text.Json.JsonSerializerOptions) As System.Text.Json.Serialization.JsonConverter
    ' The True argument lets integer values be accepted when reading.
    Return New JsonStringEnumConverter(NamingPolicy(typeToConvert), True).CreateConverter(typeToConvert, options)
  End Function
End Class
