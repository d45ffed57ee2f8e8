' Models the column part of a SELECT: an optional restriction word, an optional TopStm, an
' optional asterisk and a ColumnList. Code renders the whole clause as one string, after Check has
' rejected repeated aliases. ClausulaSelect instead splits the clause into a start (restriction
' and top) and a list of column texts, dropping top where the dialect does not allow it.
' Inicializar refuses the asterisk when the owning select reads from a database.
Imports System.Collections.Generic
Imports System.Linq

Class ColumnsClause : Inherits ScriptNode
    ''' <summary>
    ''' This is the only constructor that sets Asterisk. It leaves ColumnList as Nothing, so Columns
    ''' yields an empty list.
    ''' </summary>
    Public Sub New(ByVal r As String, ByVal t As TopStm, ByVal asterisco As Boolean)
        Restriction = r
        Top = t
        Asterisk = asterisco
    End Sub
    Public Sub New(ByVal lista As ColumnList)
        Restriction = ""
        Top = Nothing
        Me.ColumnList = lista
        lista.Padre = Me
    End Sub
    Public Sub New(ByVal lista As IEnumerable(Of Column))
        Restriction = ""
        Top = Nothing
        Me.ColumnList = New ColumnList(lista)
        Me.ColumnList.Padre = Me
    End Sub
    Public Sub New(ByVal r As String, ByVal t As TopStm, ByVal l As ColumnList)
        Restriction = r
        Top = t
        Me.ColumnList = l
    End Sub
    Protected Friend Overrides Sub Inicializar()
        If Me.SelectStm.IsFromDatabase And Asterisk Then Throw New QueryException(If(Asterisk, "No se acepta el modificador asterísco ('*')", "SQL no aceptada"), Nothing)
        If Me.SelectStm.IsFromDatabase And Not IsNothing(Top) Then

        End If
    End Sub
    ''' <summary>
    ''' Empty aliases are never added to the set, so columns without an alias may repeat. Only Code
    ''' runs this check, not ClausulaSelect.
    ''' </summary>
    Private Sub Check()
        Dim names As New StringList
        For Each c In Columns
            If names.Contains(c.AliasName) Then
                Throw New QueryException(StringUtils.Format("El nombre de columna '{0}' está repetido.", c.AliasName), Nothing)
            End If
            If c.AliasName <> "" Then names.Add(c.AliasName)
        Next
    End Sub
    Public ReadOnly Property Columns() As IEnumerable(Of Column)
        Get
            ' Returns a new copy on each call, and an empty list when there is no ColumnList.
            Return (Me.ColumnList?.Items).EmptyIfNull.ToList
        End Get
    End Property
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Check() : Dim param As String
        ' Prefixes are added in order, giving "Restriction Top columns". For example, with
        ' "DISTINCT", a Top rendering "TOP 5" and columns a, b, the result is "DISTINCT TOP 5
        ' a,b".
        ' With the asterisk, the columns listed after it follow it (SELECT *, x).
        param = String.Join(",", If(Asterisk, {"*"}, New String() {}).Concat(Columns.Select(Function(c) c.Code(config).ToString)))
        If Not IsNothing(Top) Then param = Top.Code(config) & " " & param
        If NotIsNullOrEmpty(Restriction) Then param = Restriction + " " + param
        Return param
    End Function
    Friend Function ClausulaSelect(ByVal config As Config) As ClausulaSelect
        ' Trim removes the leading space when Restriction is empty: "" & " " & "TOP 5" gives "TOP
        ' 5".
        Dim comienzo As String = If(Not IsNothing(Top) And config.Dialect.AllowTop(), (Restriction & " " & Top.Code(config)).Trim, Restriction)
        Dim parametros As New List(Of String)
        ' With the asterisk, the columns listed after it follow it (SELECT *, x).
        If Asterisk Then parametros.Add("*")
        ' SQL output leaves calculated or computed columns out of the select list, while every
        ' other output keeps all of them.
        If config.IsSql Then
            parametros.AddRange(Columns.Where(Function(c) Not c.IsCalculatedOrComputed).Select(Function(c) c.Code(config).SQL))
        Else
            parametros.AddRange(Columns.Select(Function(c) c.Code(config).SQL))
        End If
        Return New ClausulaSelect(comienzo, parametros)
    End Function
    Friend ReadOnly Property HasCalculatedColumns() As Boolean
        Get
            ' Checks IsCalculated only, not IsCalculatedOrComputed.
            Return Columns.Any(Function(c) c.IsCalculated)
        End Get
    End Property
    Friend Restriction As String
    Friend Top As TopStm
    Friend ColumnList As ColumnList
    Friend Asterisk As Boolean = False
End Class
