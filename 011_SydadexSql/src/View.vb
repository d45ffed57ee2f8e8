''' <summary>
''' Holds a view's identifier and its defining query, and renders the part of CREATE VIEW that
''' follows the keyword: the name, AS, then the query's code with surrounding whitespace and leading
''' semicolons removed. The helper functions derive name parts that statements such as
''' CreateViewStatement use for USE lines and catalog filters.
''' </summary>
Friend Class View
    Inherits ScriptNode

    Friend ReadOnly ViewIdentifier As ViewName
    Private ReadOnly SqlContent As ScriptNode

    Sub New(nombre As ViewName, sql As ScriptNode)
        Me.ViewIdentifier = nombre
        Me.SqlContent = sql
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim sql As New Text.StringBuilder
        ' SQL mode uses NombreConEsquema, which leaves out the database part when one is present.
        ' Other modes keep the full identifier.
        If config.IsSql Then
            sql.AppendLine(Me.NombreConEsquema & " AS")
        Else
            sql.AppendLine(Me.NombreCompleto & " AS")
        End If

        sql.AppendLine(Me.SqlContent.Code(config).SQL.TrimStartWhitespaces.TrimEndWhitespaces.TrimStart(";"c))
        Return sql.ToString()
    End Function

    Public Function Name() As String
        Dim n As String = Me.ViewIdentifier.Name
        Return n
    End Function

    Public Function NombreCompleto() As String
        Dim n As String = Me.ViewIdentifier.FullName
        Return n
    End Function

    Public Function TieneEsquema() As Boolean
        Dim ret As Boolean = Not Me.ViewIdentifier.Schema.IsNullOrEmpty
        Return ret
    End Function

    Public Function Esquema() As String
        Dim strEsq As String
        If Me.TieneEsquema Then
            strEsq = Me.ViewIdentifier.Schema
        Else
            strEsq = String.Empty
        End If
        Return strEsq
    End Function

    Public Function TieneDatabase() As Boolean
        Dim ret As Boolean = (Me.Database <> String.Empty)
        Return ret
    End Function

    Public Function Database() As String
        Dim partes As IEnumerable(Of String) = Me.NombreCompleto.DividePorPuntosConsiderandoCorchetes
        Dim strDb As String
        ' The database is the third part from the end. For example, db.dbo.v splits into db, dbo,
        ' v, which reversed is v, dbo, db, so ElementAt(2) is db. With two or fewer parts there is
        ' no database.
        If partes.Count > 2 Then
            strDb = partes.Reverse.ElementAt(2)
        Else
            strDb = String.Empty
        End If
        Return strDb
    End Function

    Public Function NombreConEsquema() As String
        Dim nome As String
        If Not Me.TieneDatabase Then
            nome = Me.NombreCompleto
        Else
            nome = String.Format("{0}.{1}", Me.Esquema, Me.Name.EncorchetaSiToca)
        End If
        Return nome
    End Function

End Class
