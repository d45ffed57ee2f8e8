Imports Sydadex.Sql

<Sydadex.Sql.SerializationPriority(Sydadex.Sql.SerializationPriorities.Low)>
Public Class JoinBase
    Implements ICommonJoin
    'ESTO DEBE REDEFINIRSE AQUI
    Public Event RelacionVerificada As EventHandler
    Private _Predicate As Sydadex.Sql.IExpression
    ''' <summary>
    ''' Tipo de relacion entre las tablas
    ''' </summary>
    Public Property JoinType As Sydadex.Sql.JoinType Implements ICommonJoin.JoinType
    ''' <summary>
    ''' Expresión que contiene la relacion entre las tablas
    ''' </summary>
    Public Property Predicate As Sydadex.Sql.IExpression Implements ICommonJoin.Predicate
        Get
            ' USING columns take precedence: while either list has entries the predicate reads as
            ' Nothing, though the setter still stores it.
            If UsingColumnsTable1.IsNullOrEmpty AndAlso UsingColumnsTable2.IsNullOrEmpty Then
                Return _Predicate
            Else
                Return Nothing
            End If
        End Get
        Set(value As Sydadex.Sql.IExpression)
            _Predicate = value
        End Set
    End Property
    ''' <summary>
    ''' Campos que hacen "USING" en la tabla de la izquierda
    ''' </summary>
    Public Property UsingColumnsTable1 As IEnumerable(Of String) Implements ICommonJoin.UsingColumnsTable1
    ''' <summary>
    ''' Campos que hacen "USING" en la tabla de la derecha
    ''' </summary>
    Public Property UsingColumnsTable2 As IEnumerable(Of String) Implements ICommonJoin.UsingColumnsTable2

    ''' <summary>
    ''' Indica si el join no es el adecuado de acuerdo con el resultado de la verificación
    ''' </summary>
    Public ReadOnly Property TieneError As Boolean Implements ICommonJoin.TieneError
        Get
            ' An unverified join never reports an error; a verified one does for any result other
            ' than CorrectOperation.
            Return EstaVerificado AndAlso VerificationResult.ResultType <> Sydadex.Sql.MessageStyle.CorrectOperation
        End Get
    End Property

    Public ReadOnly Property EstaVerificado As Boolean Implements ICommonJoin.EstaVerificado
        Get
            Return VerificationResult IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' OBTIENE LA TABLA DE LA I"Z"QUIERDA
    ''' </summary>
    Public Overridable Function Table1() As Sydadex.Sql.ITable Implements ICommonJoin.Table1
        Return Catalog.FindTableByAlias(TableAlias1)
    End Function

    ''' <summary>
    ''' OBTIENE LA TABLA DE LA DERECHA
    ''' </summary>
    Public Overridable Function Table2() As Sydadex.Sql.ITable Implements ICommonJoin.Table2
        Return Catalog.FindTableByAlias(TableAlias2)
    End Function

    Public Property TableAlias1 As String Implements ICommonJoin.TableAlias1

    Public Property TableAlias2 As String Implements ICommonJoin.TableAlias2

    Public Property Catalog As Sydadex.Sql.ICatalog Implements ICommonJoin.Catalog

    Public Property VerificationResult As JoinVerification Implements ICommonJoin.VerificationResult

    Public Property AvoidVerification As Boolean Implements ICommonJoin.AvoidVerification
    ''' <summary>
    ''' Prioridad del Join (cuanto mayor sea más prioridad tiene)
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute("priority")>
    Public Property Priority() As Integer Implements ICommonJoin.Priority

    ''' <summary>
    ''' A key declared on the left table is tried first; with AvoidVerification set the inverse
    ''' direction is never consulted.
    ''' </summary>
    Public Function GetFKAnyDirection() As IForeignKey Implements ICommonJoin.GetFKAnyDirection
        Dim fk = GetFK()
        If fk IsNot Nothing Then Return fk
        If AvoidVerification Then Return Nothing
        Return GetInverseFK()
    End Function

    Public Function IsForeignKey() As Boolean
        Return GetFK() IsNot Nothing
    End Function

    ''' <summary>
    ''' INDICA SI USA UNA CLAVE FORANEA
    ''' </summary>
    Public Function IsUsingForeignKey() As Boolean
        Return GetFKAnyDirection() IsNot Nothing
    End Function
    ''' <summary>
    ''' Indica en segun que caso se debe mostrar que hay realcion con la tabla
    ''' </summary>
    Public Function IsVeryCorrectJoin() As Boolean
        If Not IsUsingForeignKey() Then
            ' Without a foreign key in either direction, only an inner join on unique right-side
            ' fields qualifies.
            Return JoinType = Sydadex.Sql.JoinType.Inner AndAlso Me.Table2FieldsAreUnique()
        End If
        If JoinType = Sydadex.Sql.JoinType.Inner Then Return True
        ' A left join qualifies only through a non-nullable key declared on the left table; an
        ' inverse-only key gives False.
        If IsForeignKey() Then Return JoinType = Sydadex.Sql.JoinType.Left AndAlso Not GetFK().IsNullable
        Return False
    End Function

    Protected Function GetFK() As IForeignKey
        Return GetFK(False)
    End Function

    Private Function GetInverseFK() As IForeignKey
        Return GetFK(True)
    End Function

    Private Function GetFK(inverse As Boolean) As IForeignKey
        Dim ThisTable As Sydadex.Sql.ITable
        Dim otherTable As Sydadex.Sql.ITable
        Dim thisColumns, otherColumns As IEnumerable(Of String)
        If Not inverse Then
            ThisTable = Table1()
            otherTable = Table2()
            ' Column lists are lower-cased and a missing list counts as empty, so key matching
            ' ignores case.
            thisColumns = UsingColumnsTable1.EmptyIfNull.ToLower.ToList
            otherColumns = UsingColumnsTable2.EmptyIfNull.ToLower.ToList
        Else
            ThisTable = Table2()
            otherTable = Table1()
            thisColumns = UsingColumnsTable2.EmptyIfNull.ToLower.ToList
            otherColumns = UsingColumnsTable1.EmptyIfNull.ToLower.ToList
        End If

        ' Tables that are not ICommonTable never yield a key.
        If TypeOf ThisTable Is ICommonTable Then
            For Each ForeignKey In ThisTable.Cast(Of ICommonTable).ForeignKeys.EmptyIfNull
                ' And evaluates both sides, so otherTable?. keeps a missing right table from
                ' throwing.
                If (otherTable IsNot Nothing) And ForeignKey.ReferencedTableName.EsEquivalente(otherTable?.TableName) Then
                    Dim thisColumnNames = ForeignKey.ColumnNames.SkipNulls.ToLower.ToList
                    Dim otherColumnNames = ForeignKey.ReferencedColumnNames.SkipNulls.ToLower.ToList
                    ' The first key whose local and referenced columns both pass TieneLoMismo
                    ' wins.
                    If thisColumnNames.TieneLoMismo(thisColumns) AndAlso otherColumnNames.TieneLoMismo(otherColumns) Then
                        Return ForeignKey
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Verifica el Join contra la Base de datos
    ''' </summary>
    Public Sub Verify() Implements ICommonJoin.Verify
        ' data decides whether RelacionVerificada is raised.
        Dim data = False
        If AvoidVerification Then
            ' Skipping verification discards any result; the event fires only if one existed.
            data = VerificationResult IsNot Nothing
            VerificationResult = Nothing
        ElseIf IsVeryCorrectJoin() Then
            ' No previous result or a timed one raises the event; a previous untimed result does
            ' not, so repeating this branch stays quiet.
            data = If(VerificationResult?.Duration.HasValue, True)
            VerificationResult = New JoinVerification(Language.Literals.ThisJoinHasReferentialIntegrityInTheDatabaseItsCorrectionIsAssured, Sydadex.Sql.MessageStyle.CorrectOperation, Nothing)
        Else
            data = True
            ' A database check always replaces the result and raises the event; Catalog must be an
            ' ICommonCatalog.
            VerificationResult = Me.Check(Catalog.Cast(Of ICommonCatalog).DataSourceEfectivo)
        End If
        If data Then
            RaiseEvent RelacionVerificada(Me, EventArgs.Empty)
        End If
    End Sub

End Class
