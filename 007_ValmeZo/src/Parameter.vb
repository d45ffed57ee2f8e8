' Defines a catalog-serialized parameter with a key, a data type, a value expression and an
' optional list-of-values object referenced by GUID. It raises change notifications for bindings.
' DataType and LOVObjectGUID are linked: choosing a LOV object sets the data type from that
' object, while setting the data type directly clears the GUID. The _IsChangingLOVObject flag
' stops the first from triggering the second. LOVObject and IsCatalogParameter resolve against the
' catalog supplied through UpdateCatalog, Clone or CopyValue.
Imports ValmeZo.Model
Imports Sydadex.Sql

<SDL("PARAMETER", Sydadex.Sql.SerializationModes.Catalog)>
Public Class Parameter
    Inherits NotifyPropertyChanged

    Public Property DataType As ParametersDataType
        Set(value As ParametersDataType)
            _DataType = value
            RaisePropertyChanged("DataType")
            ' The LOV link is cleared when the type is set by hand, but not while LOVObjectGUID's
            ' setter is deriving the type.
            If Not _IsChangingLOVObject Then LOVObjectGUID = Nothing
        End Set
        Get
            Return _DataType
        End Get
    End Property
    Public Property Value As SydadexExpression
        Set(value As SydadexExpression)
            _Value = value
            RaisePropertyChanged("Value")
            ' IsConstant is computed from Value, so its listeners are notified too.
            RaisePropertyChanged("IsConstant")
        End Set
        Get
            Return _Value
        End Get
    End Property
    Public Property Key As String
        Set(value As String)
            _Key = value
            RaisePropertyChanged("Key")
        End Set
        Get
            Return _Key
        End Get
    End Property
    Private _IsChangingLOVObject As Boolean

    Public Property LOVObjectGUID As String
        Set(value As String)
            ' The flag keeps the DataType assignment below from clearing the GUID being set.
            _IsChangingLOVObject = True
            _LOVObjectGUID = value
            RaisePropertyChanged("LOVObjectGUID")
            RaisePropertyChanged("LOVObject")
            Dim targetObject = Me.LOVObject
            ' With no catalog, or no item found for the GUID, the data type is left unchanged.
            If targetObject IsNot Nothing Then DataType = targetObject.GetDataType.ToParameterDataType
            _IsChangingLOVObject = False
        End Set
        Get
            Return _LOVObjectGUID
        End Get
    End Property
    Private _DataType As ParametersDataType
    Private _Value As SydadexExpression
    Private _Key As String
    Private _LOVObjectGUID As String
    Public Property Description As String
        Set(value As String)
            _Description = value
        End Set
        Get
            Return _Description
        End Get
    End Property
    Public Property AvailableBusinessItemsGuids As IEnumerable(Of String)
    Private _Description As String
    ''' <summary>
    ''' Set only by UpdateCatalog, Clone and CopyValue; without it, LOVObject is Nothing and
    ''' IsCatalogParameter is False.
    ''' </summary>
    Private Catalogo As ICommonCatalog

    ''' <summary>
    ''' A parameter is assigned once it holds a value.
    ''' </summary>
    Public ReadOnly Property IsAssigned As Boolean
        Get
            Return Value IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsConstant As Boolean
        Get
            Return Value IsNot Nothing AndAlso Value.IsConstant
        End Get
    End Property

    <NoSerialize> Public ReadOnly Property IsCatalogParameter As Boolean
        Get
            ' The match is by Key against the catalog's own parameters, using EsEquivalente.
            Return Catalogo IsNot Nothing AndAlso Catalogo.Parameters.EmptyIfNull.Any(Function(param) param.Key.EsEquivalente(Me.Key))
        End Get
    End Property

    <NoSerialize> Public ReadOnly Property LOVObject As ICommonBusinessItem
        Get
            Return If(Catalogo Is Nothing Or LOVObjectGUID.IsNullOrEmpty, Nothing, Catalogo.AllItems.FindItemByIdentifier(LOVObjectGUID))
        End Get
    End Property

    Public Sub UpdateCatalog(cat As ICommonCatalog)
        Catalogo = cat
        ' LOVObject depends on the catalog, so bound views are told to re-read it.
        If Not LOVObjectGUID.IsNullOrEmpty Then RaisePropertyChanged("LOVObject")
        If Value IsNot Nothing Then
            Value.Catalog = cat
            ' The value expression is rebuilt from its GUID form against the new catalog.
            Value.Value = Value.RenreVoWithGuids.ToExpression(cat)
        End If
    End Sub

    Public Function Clone() As Parameter
        Dim c = Me.SydadexClone()
        ' The catalog reference is copied explicitly after SydadexClone.
        c.Catalogo = Catalogo
        Return c
    End Function

    Friend Sub CopyValue(param As Parameter)
        If param IsNot Nothing Then
            Me.Value = param.Value
            Me.Catalogo = param.Catalogo
        End If
    End Sub

    Public Sub CopyAllFrom(param As Parameter)
        ' ParamKey strips every leading "@", so exactly one is put back, e.g. "@@Year" becomes
        ' "@Year".
        Me.Key = $"@{param.ParamKey}"
        ' Order matters: setting DataType clears the LOV GUID, and the next line restores it and
        ' may re-derive the type from the LOV object.
        Me.DataType = param.DataType
        Me.LOVObjectGUID = param.LOVObjectGUID
        Me.Description = param.Description
        Me.Value = param.Value
        Me.AvailableBusinessItemsGuids = param.AvailableBusinessItemsGuids
    End Sub

    Public ReadOnly Property ParamKey As String
        Get
            ' A Nothing key gives Nothing.
            Return Key?.TrimStart("@"c)
        End Get
    End Property

    Public Function IsRecursive() As Boolean
        ' A parameter is recursive when its own value refers to it, e.g. key "@Year" with an
        ' expression or business-item definition whose SQL variables include "@Year".
        If TypeOf Value?.Value Is IExpression AndAlso CType(Value.Value, IExpression).SqlVariables.Contains($"@{ParamKey}") Then
            Return True
        ElseIf TypeOf Value?.Value Is ICommonBusinessItem AndAlso CType(Value.Value, ICommonBusinessItem).Definition.SqlVariables.Contains($"@{ParamKey}") Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
