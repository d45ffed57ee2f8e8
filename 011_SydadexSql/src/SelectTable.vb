''' <summary>
''' Represents a table reference written as a select, and renders the same fields in two forms. In
''' SQL mode it emits SELECT columns FROM name, plus a WHERE line when a filter exists. Otherwise it
''' emits the type keyword and the name, then the explicit column list in parentheses, then the
''' filter's own text. Columns always holds a usable clause for the CustomSelect contract, while
''' TableColumns records whether columns were actually given.
''' </summary>
Friend Class SelectTable
    Inherits ScriptNode
    Implements CustomSelect


    Private ReadOnly Name As TableName
    Private ReadOnly TableColumns As ColumnsClause
    Private ReadOnly TableFilter As TableFilter
    Private ReadOnly Tipo As String


    Sub New(tipo As String, name As TableName, campos As ColumnsClause, filter As TableFilter)
        Me.Tipo = tipo
        Me.Name = name
        Me.TableColumns = campos
        ' With no columns given, Columns gets a default clause built from an empty string and
        ' True, so readers of Columns never see Nothing, while TableColumns stays Nothing.
        If campos Is Nothing Then
            Me.Columns = New ColumnsClause("", Nothing, True)
        Else
            Me.Columns = campos
        End If

        Me.TableFilter = filter
    End Sub

    Public ReadOnly Property AliasName As String
        Get
            Return Me.Name.Name
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        Dim cadena As New System.Text.StringBuilder

        If config.IsSql Then
            cadena.AppendLine($"SELECT {Me.Columns.Code(config)} FROM {Me.Name.Code(config)}")
            If Me.TableFilter IsNot Nothing Then
                cadena.AppendLine("WHERE " & Me.TableFilter.Code(config))
            End If
        Else
            ' The non-SQL form reads TableColumns, not Columns, so the default clause from the
            ' constructor is never printed here.
            cadena.Append($"{Me.Tipo} {Me.Name.Code(config)}")

            If Me.TableColumns IsNot Nothing Then
                cadena.Append(Me.TableColumns.Code(config).ToString.Entreparentesis)
            End If

            If Me.TableFilter IsNot Nothing Then
                cadena.Append(Me.TableFilter.Code(config))
            End If
        End If

        Return cadena.ToString.EnUnaLinea
    End Function

    ''' <summary>
    ''' Columnas resultantes de la consulta
    ''' </summary>
    ''' <returns></returns>
    Public Property Columns As ColumnsClause Implements CustomSelect.Columns

End Class
