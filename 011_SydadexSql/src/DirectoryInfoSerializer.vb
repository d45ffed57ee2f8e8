''' <summary>
''' Wraps a directory for script serialization, holding either a DirectoryInfo or a bare path text.
''' Path, StringValue and IExpression inputs only store the text in FullName, and the Item getter
''' resolves it against BaseDirectory on every read, so BaseDirectory should be set before Item,
''' Deserialize, Serialize or ToString are used. Serialize emits the DIRECTORY keyword followed by
''' the serialized path, while ToString gives only the FullNiceName text.
''' </summary>
Friend Class DirectoryInfoSerializer
  Inherits StringSerializer(Of IO.DirectoryInfo)
  Implements IDeserializer
  Implements IFileSystemSerializer

  Public Sub New(ByVal item As IO.DirectoryInfo)
    MyBase.New(item)
  End Sub

  Sub New(ByVal name As String)
    MyBase.New(Nothing)
    Me.FullName = name
  End Sub

  Public Sub New(ByVal expr As StringValue)
    Me.New(expr.Cadena)
  End Sub

  Sub New(ByVal item As GenericPathString)
    MyBase.New(New IO.DirectoryInfo(item.Fullname))
  End Sub

  Sub New(ByVal expr As IExpression)
    Me.New(ToStringDirectoryInfo(expr))
  End Sub

  ''' <summary>
  ''' Nothing or NULL input gives Nothing; a directory-info expression gives its FullName, and any
  ''' other expression gives the text of its constant value, or Nothing when it has none.
  ''' </summary>
  Private Shared Function ToStringDirectoryInfo(ByVal expr As Expression) As String
    If expr Is Nothing Or ExtensionesDeExpression.IsNull(expr) Then Return Nothing
    If ExtensionesDeExpression.IsDirectoryInfo(expr) Then
      Return DirectCast(expr.ExpressionUnaryContent.Value(), IO.DirectoryInfo).FullName
    Else
      Return ExtensionesDeExpression.ConstantValue(expr)?.ToString()
    End If
  End Function

  Public Overrides Function Serialize() As String
    If Not Item.IsInDropbox Then
      Return $"DIRECTORY {CronoSerialize(Of String)(Item.FullNiceName())}"
    Else
      Return $"DIRECTORY {CronoSerialize(Of String)(Item.FullName)}"
    End If
  End Function

  Public Overrides Function ToString() As String
    Return Item.FullNiceName()
  End Function

  Private ReadOnly FullName As String
  Private _BaseDirectory As GenericPathString
  Public Property BaseDirectory As GenericPathString Implements IFileSystemSerializer.BaseDirectory
    Get
      Return Me._BaseDirectory
    End Get
    Set(value As GenericPathString)
      Me._BaseDirectory = value
    End Set
  End Property

  Public Function Deserialize() As Object Implements IDeserializer.Deserialize
    Return Me.Item
  End Function

  Public Overrides Property Item As IO.DirectoryInfo
    Get
      If MyBase.Item IsNot Nothing Then Return MyBase.Item
      Return FullName.ToDirectoryInfo(Me.BaseDirectory)
    End Get
    Set(value As IO.DirectoryInfo)
      MyBase.Item = value
    End Set
  End Property
End Class
