' Wraps a file for script serialization, taking a FileInfo directly or a path text that the Item
' getter resolves against BaseDirectory on every read. Serialize emits the FILE keyword followed
' by the serialized path, and Deserialize returns the resolved FileInfo.
Imports System.IO
Friend Class FileInfoSerializer
  Inherits CustomSerializer(Of IO.FileInfo)
  Implements IDeserializer
  Implements IFileSystemSerializer

  Public Sub New(item As IO.FileInfo)
    MyBase.New(item)
  End Sub

  Public Sub New(item As GenericPathString)
    MyBase.New(New IO.FileInfo(item.Fullname))
  End Sub

  Public Sub New(fullName As String)
    MyBase.New(Nothing)
    Me.FullName = fullName
  End Sub

  Public Sub New(fullName As StringValue)
    Me.New(fullName.Cadena)
  End Sub

  Public Sub New(expr As IExpression)
    Me.New(ToStringFileInfo(expr))
  End Sub

  Public Sub New(value As FileLiteralValue)
    ' A file literal's Value is converted to FileInfo through CronoConvert.Cast instead of being
    ' resolved against BaseDirectory.
    MyBase.New(CronoConvert.Cast(Of IO.FileInfo)(value.Value()))
  End Sub

  Private Shared Function ToStringFileInfo(ByVal expr As Expression) As String
    ' Nothing or NULL input gives Nothing; otherwise the text of the constant value, if there is
    ' one, becomes the path.
    If expr Is Nothing Or ExtensionesDeExpression.IsNull(expr) Then Return Nothing
    Return ExtensionesDeExpression.ConstantValue(expr)?.ToString()
  End Function

  Public Overrides Function Serialize() As String

    If Item.Directory.IsInDropbox Then
      Return $"FILE {CronoSerialize(Of String)(Item.ToString())}"
    Else
      Return $"FILE {CronoSerialize(Of String)(Item.FullNiceName())}"
    End If
  End Function

  Public Function Deserialize() As Object Implements IDeserializer.Deserialize
    Return Me.Item
  End Function


  Private _BaseDirectory As GenericPathString
  Public Property BaseDirectory As GenericPathString Implements IFileSystemSerializer.BaseDirectory
    Get
      Return Me._BaseDirectory
    End Get
    Set(value As GenericPathString)
      Me._BaseDirectory = value
    End Set
  End Property
  Private ReadOnly FullName As String

  Public Overrides Property Item As IO.FileInfo
    Get
      If MyBase.Item IsNot Nothing Then Return MyBase.Item
      ' With no stored item and no path text, Item is Nothing.
      Return FullName?.ToFileInfo(Me.BaseDirectory)
    End Get
    Set(value As IO.FileInfo)
      MyBase.Item = value
    End Set
  End Property
End Class
