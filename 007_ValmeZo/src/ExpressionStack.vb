' Resolves named expressions by searching a lazily built security dictionary first and then each
' pushed dictionary in the stack's enumeration order, which for a Stack runs from the most
' recently pushed down to the oldest. Item and ContainsKey share that search through
' StackedDictionaries, so the first dictionary holding a key wins. Keys and Dictionary instead
' expose one merged view built by Combine.
Imports Sydadex.Sql

Public Class ExpressionStack
    Inherits Stack(Of ExpressionDictionary)

    Public Sub New(engine As EngineContext)
        Me.Engine = engine
    End Sub

    Public ReadOnly Property Engine As EngineContext

    ''' <summary>
    ''' Returns the value from the first dictionary that has the key. The security entry therefore
    ''' shadows any pushed variable with the same key. A key found nowhere raises a SydadexException
    ''' naming the key.
    ''' </summary>
    Function Item(key As String) As IExpression
        For Each dic In StackedDictionaries()
            If dic.ContainsKey(key) Then
                Return dic(key)
            End If
        Next
        Throw New SydadexException(String.Format(Language.Literals.UndefinedVariableInDictionaryKeyColonParameterBetweenParentheses, key))
    End Function

    Public Const GlobalVariablesCount As Integer = 1

    Public ReadOnly Property Keys As IEnumerable(Of String)
        Get
            Return Dictionary.Keys
        End Get
    End Property

    Function ContainsKey(key As String) As Boolean
        For Each dic In StackedDictionaries()
            If dic.ContainsKey(key) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' A null key returns Nothing instead of failing. A present key is searched twice: once by
    ''' ContainsKey and once by Item.
    ''' </summary>
    Function GetIfExists(key As String) As IExpression
        If key IsNot Nothing AndAlso ContainsKey(key) Then
            Return Item(key)
        End If
        Return Nothing
    End Function

    Function Dictionary() As ExpressionDictionary
        Return StackedDictionaries.Combine
    End Function

    Const CurrentUserKey As String = "CurrentUser"

    Private _SecurityDictionary As ExpressionDictionary
    ''' <summary>
    ''' Built once on first access and then cached. It holds the Windows user name under
    ''' CurrentUserKey, so a later change of user is not reflected.
    ''' </summary>
    Public ReadOnly Property SecurityDictionary As ExpressionDictionary
        Get
            If _SecurityDictionary Is Nothing Then
                _SecurityDictionary = New ExpressionDictionary
                Dim qla As String = CurrentDomain.WindowsUserName
                _SecurityDictionary.Add(CurrentUserKey, qla.ToExpression)
            End If
            Return _SecurityDictionary
        End Get
    End Property

    Private Iterator Function StackedDictionaries() As IEnumerable(Of ExpressionDictionary)
        Yield SecurityDictionary
        For Each aux In Me
            Yield aux
        Next
    End Function


End Class
