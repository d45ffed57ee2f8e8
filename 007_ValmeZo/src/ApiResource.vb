' Describes one node of a tree of API routes: a path split into segments, where a segment starting
' with ":" is a variable (optionally typed with "#"), plus allowed HTTP methods, authorizations, a
' table and data. Initialize links each child to its parent, and from then on AllParts, FullPath,
' SamplePath and Pattern build the full route by joining the parent's segments before this node's
' own. Match compares an incoming path's segments with that route, and GetVariables turns the
' matching URL values into typed SQL variables. With POST and PostToParent set, the last segment
' is left out, so the POST goes to the parent route.
Imports System.Net.Http
Imports Sydadex.Sql
Imports ValmeZo

Public Class ApiResource
  Implements IApiResource, IContainer(Of IApiResource), IAuthorizationContainer

  Private _Path As String

  Public ReadOnly Property Parts As New List(Of String)

  Public Property Path As String Implements IApiResource.Path
    Get
      Return _Path
    End Get
    Set(value As String)
      ' Parts is rebuilt on every set, so it always mirrors the normalized _Path; an empty path
      ' leaves Parts empty.
      _Path = value.TrimSlashes.TrimAllWhitespace
      Parts.Clear()
      If Not Path.IsNullOrEmpty Then Parts.AddRange(_Path.Split("/"))
    End Set
  End Property

  Public Property Description As String Implements IApiResource.Description
  Public Property DefaultValue As String Implements IApiResource.DefaultValue

  Public Property AllowGET As Boolean Implements IApiResource.AllowGET
  Public Property AllowPOST As Boolean Implements IApiResource.AllowPOST
  Public Property PostToParent As Boolean Implements IApiResource.PostToParent
  Public Property AllowPUT As Boolean Implements IApiResource.AllowPUT
  Public Property AllowDELETE As Boolean Implements IApiResource.AllowDELETE
  Public Property Items As IEnumerable(Of IApiResource) Implements IApiResource.Items, IContainer(Of IApiResource).Items
  Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IApiResource.Authorizations, IAuthorizationContainer.Authorizations
  Public Property Table As String Implements IApiResource.Table

  Public Property Data As IApiData Implements IApiResource.Data


  Public Function AllVariables(met As HttpMethod) As IEnumerable(Of String)
    Return AllParts(met).Select(Function(part) ApiResource.GetVariableName(part)).SkipNulls
  End Function

  Public ReadOnly Property Variables As IEnumerable(Of String)
    Get
      Return Parts.Select(Function(part) ApiResource.GetVariableName(part)).SkipNulls
    End Get
  End Property

  ''' <summary>
  ''' Counts must be equal. Variable segments accept any value, and literal segments must be equal
  ''' or pass EsEquivalente. For example, [users, :id] matches [users, 42] but not [users, 42, x].
  ''' </summary>
  Friend Function Match(path As IEnumerable(Of String), method As HttpMethod) As Boolean
    Dim _parts = Me.AllParts(method)

    If path.Count <> _parts.Count Then Return False

    For Each i In _parts.Count.Range(0)
      Dim _part = _parts.ElementAt(i)
      If ApiResource.GetVariableName(_part) Is Nothing Then
        Dim _current = path.ElementAt(i)
        If _part <> _current AndAlso Not (_part.EsEquivalente(_current)) Then
          Return False
        End If
      End If
    Next
    Return True
  End Function

  Public Function AllItems() As IEnumerable(Of IApiResource)
    Return Items.AllRecursive(Function(i) i.Items)
  End Function

  Public Function AllParts(method As HttpMethod) As List(Of String)
    ' With parent "users" and child ":id", GET gives [users, :id] but POST with PostToParent gives
    ' only [users].
    If method = HttpMethod.Post And PostToParent Then
      Return AllParts.AllButLast.ToList
    Else
      Return AllParts()
    End If
  End Function

  Public Function AllParts() As List(Of String)

    ' Parent is Nothing until Initialize runs from the root, so before that only this node's own
    ' segments are returned.
    Return (Parent?.AllParts).EmptyIfNull.Concat(Me.Parts).ToList

  End Function

  ''' <summary>
  ''' The root comes first and this node comes last.
  ''' </summary>
  Public Function ParentResources() As IEnumerable(Of ApiResource)
    If Me.Parent Is Nothing Then
      Return {Me}
    Else
      Return Me.Parent.ParentResources.ConcatOne(Me)
    End If
  End Function

  Public Property Parent As ApiResource


  Public Sub Initialize() Implements IApiResource.Initialize
    ' Every child must be an ApiResource, or Cast throws while enumerating. A null Items marks a
    ' leaf.
    For Each child In Items.EmptyIfNull.Cast(Of ApiResource)
      child.Parent = Me
      child.Initialize()
    Next
  End Sub

  Public ReadOnly Property FullPath As String Implements IApiResource.FullPath
    Get
      Dim ll_partes As New List(Of String)

      For Each part In Parts
        Dim var = ApiResource.GetVariableName(part)

        If var Is Nothing Then
          ll_partes.Add(part)
        Else
          ' The "#type" suffix is dropped, so ":id#T" is shown as ":id".
          ll_partes.Add($":{var}")
        End If
      Next

      Dim local = String.Join("/", ll_partes)
      If Parent Is Nothing Then Return local
      Return $"{Parent.FullPath}/{local}".TrimSlashes
    End Get

  End Property

  Public ReadOnly Property SamplePath As String Implements IApiResource.SamplePath
    Get
      Dim _diccionario = MetadataApiService.SampleDictionary
      Dim ll_partes As New List(Of String)

      For Each part In Parts.EmptyIfNull
        Dim var = ApiResource.GetVariableName(part)

        If var Is Nothing Then
          ll_partes.Add(part)
        ElseIf _diccionario.ContainsKey(var) Then
          ll_partes.Add(_diccionario(var))
        Else
          ll_partes.Add($":{var}")
        End If
      Next

      Dim local = String.Join("/", ll_partes)
      If Parent Is Nothing Then Return local
      Return $"{Parent.SamplePath}/{local}".TrimSlashes
    End Get

  End Property

  ''' <summary>
  ''' This overload always uses GET, so PostToParent never shortens it.
  ''' </summary>
  Public Function Pattern() As String Implements IApiResource.Pattern
    Return Pattern(HttpMethod.Get)
  End Function

  Public Function Pattern(method As HttpMethod) As String
    Dim ret As New List(Of String)

    For Each part In Me.AllParts(method)
      Dim var = ApiResource.GetVariableName(part)

      If var Is Nothing Then
        ret.Add(part)
      Else
        ' For example, [users, :id#T] becomes "users/{id}".
        ret.Add("{" & var & "}")
      End If
    Next

    Return String.Join("/", ret)
  End Function

  ''' <summary>
  ''' The name runs from after the colon up to the first "#", so ":id#T" gives "id". A literal
  ''' segment gives Nothing, and the callers rely on that.
  ''' </summary>
  Public Shared Function GetVariableName(part As String) As String

    If part.StartsWith(":") Then
      Return part.Substring(1).Split("#").First

    End If

    Return Nothing

  End Function

  Public Shared Function GetVariableType(part As String) As ScalarDataType

    ' Exactly one "#" is needed: ":a#b#c" and ":a" both give 0, and so does a suffix that ToEnum
    ' cannot parse.
    If part.StartsWith(":") AndAlso
       (part.Split("#").Count = 2) Then
      Return part.Split("#").Last.ToEnum(Of ScalarDataType)(CType(0, ScalarDataType))
    Else
      Return 0
    End If

  End Function

  Public Iterator Function GetVariables(path As String, method As HttpMethod) As IEnumerable(Of ISqlVariable)

    Dim _current As ISqlVariable = Nothing
    Dim _path As List(Of String) = path.GetUrlParts.Select(Function(p) p).Reverse.ToList
    Dim _parts As List(Of String) = Me.AllParts(method)
    Dim _datos As List(Of String) = path.GetUrlParts.ToList

    ' Segments are read from last to first, so the variables come out in reverse order of where
    ' they appear in the route.
    For Each i In _parts.Count.Range(0).Reverse

      Dim _part = _parts.ElementAt(i)

      Dim _variable = ApiResource.GetVariableName(_part)

      If _variable Is Nothing Then
        Continue For
      End If

      ' The URL segment at the same index as the route segment is used. The URL must have at least
      ' as many segments as the route, as Match's equal-count check guarantees for a matched path.
      Dim _dato = _datos.ElementAt(i)

      ' The raw text is converted to the segment's declared scalar type before it is wrapped as an
      ' expression.
      Dim _expression = SydadexConvert.CreateExpression(_dato.ToScalar(ApiResource.GetVariableType(_part)))
      _current = New SqlVariable With {.Name = _variable, .Expression = _expression}

      Yield _current

    Next

  End Function

  Public ReadOnly Iterator Property AllowedMethods As IEnumerable(Of HttpMethod) Implements IApiResource.AllowedMethods
    Get
      ' Methods are always given in the order GET, POST, PUT, DELETE, skipping any that are not
      ' allowed.
      If Me.AllowGET Then Yield HttpMethod.Get
      If Me.AllowPOST Then Yield HttpMethod.Post
      If Me.AllowPUT Then Yield HttpMethod.Put
      If Me.AllowDELETE Then Yield HttpMethod.Delete
    End Get
  End Property

  Public Iterator Function AllDatas() As IEnumerable(Of ApiData)
    For Each i In Me.Data.AllItems
      Yield i
    Next
  End Function

End Class
