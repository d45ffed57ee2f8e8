''' <summary>
''' SQL transaction and error-raising statements, each rendering its text without a terminator.
''' StartTransactionStatement returns its keyword text unchanged. Commit and Rollback append the
''' transaction word in upper case and trim the result, so "tran" gives "COMMIT TRAN" and an empty
''' word gives just "COMMIT". ThrowStatement writes a bare THROW when there are no expressions. For
''' SQL with exactly one expression, it goes through GenericThrow as "THROW 50001,msg,1"; otherwise
''' the list follows THROW as written. RaiseStatement wraps its arguments in RAISERROR(...). When no
''' list is given it uses 'Error',16,1, and for SQL with one expression it appends ",16,1".
''' </summary>
Friend Class StartTransactionStatement
    Inherits SqlStm

    Private ReadOnly StartOrBeginTransaction As String

    Public Sub New(n As String)
        MyBase.New(InstructionType.StartTransaction)
        StartOrBeginTransaction = n
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return Me.StartOrBeginTransaction
    End Function
End Class


Friend Class CommitStatement
    Inherits SqlStm

    Private ReadOnly Transaction As String

    Public Sub New(tran As String)
        MyBase.New(InstructionType.Commit)
        Transaction = tran
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return ("COMMIT " + Transaction.ToUpper).Trim
    End Function
End Class


Friend Class RollbackStatement
    Inherits SqlStm

    Private ReadOnly Transaction As String

    Public Sub New(tran As String)
        MyBase.New(InstructionType.Rollback)
        Transaction = tran
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return ("ROLLBACK " + Transaction.ToUpper).Trim
    End Function
End Class


Friend Class ThrowStatement
    Inherits SqlStm

    Private ReadOnly Expr As ExpressionList

    Public Sub New(v As ExpressionList)
        MyBase.New(InstructionType.Throw)
        Expr = v
    End Sub

    Public Shared Function GenericThrow(msg As String, Type As SqlDialect) As String
        Return $"THROW 50001,{msg},1"
    End Function

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim dialect = config.ActualDialect
        If Expr Is Nothing Then
            Return "THROW"
        End If
        If config.IsSql AndAlso Expr.Nodes.Count = 1 Then
            Return GenericThrow(Expr.Code(config), dialect)
        Else
            Return "THROW " & Expr.Code(config)
        End If
    End Function
End Class


Friend Class RaiseStatement
    Inherits SqlStm

    Private ReadOnly Expr As ExpressionList

    Public Sub New(v As ExpressionList)
        MyBase.New(InstructionType.Throw)
        Expr = v
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim msg As String = Nothing
        If Expr Is Nothing Then
            msg = "'Error',16,1"
        Else
            If config.IsSql AndAlso Expr.Nodes.Count = 1 Then
                msg = $"{Expr.Code(config)},16,1"
            Else
                msg = Expr.Code(config)
            End If
        End If

        Return $"RAISERROR({msg})"
    End Function
End Class
