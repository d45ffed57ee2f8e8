''' <summary>
''' Wraps a path or URI string and splits it around the "://" separator. Protocol is the text before
''' the first colon, and Name is the rest without the two slashes. Host is the first segment of Name
''' and Path is what follows it. Plain paths have no protocol or host and return Fullname for both
''' Name and Path.
''' </summary>
<StringWidening> Public Class GenericPathString
	Public Property Fullname As String

	Public Sub New(ByVal path As String)
		Me.Fullname = path
	End Sub
	Public Sub New(dir As IO.DirectoryInfo)
		Me.Fullname = dir.ToString
	End Sub
	Public Sub New(uri As Uri)
		Me.Fullname = uri.ToString
	End Sub
	Public Shared Widening Operator CType(path As GenericPathString) As String
		Return path.Fullname
	End Operator
	Public Shared Narrowing Operator CType(path As String) As GenericPathString
		Return New GenericPathString(path)
	End Operator

	Public ReadOnly Property Protocol As String
		Get
			If Not Me.Fullname.Contains("://") Then
				Return Nothing
			Else
				Return Me.Fullname.Split(":"c).First
			End If
		End Get
	End Property
	Public Overrides Function ToString() As String
		Return Me.Fullname
	End Function
	Public ReadOnly Property Name As String
		Get
			If Me.Protocol Is Nothing Then
				Return Me.Fullname
			Else
				Return Me.Fullname.Split(":"c).Skip(1).Join(":").Substring(2)
			End If
		End Get
	End Property

	Public ReadOnly Property Host As String
		Get
			If Me.Protocol Is Nothing Then
				Return Nothing
			Else
				Return Me.Name.Split("/"c).First
			End If
		End Get
	End Property

	Public ReadOnly Property Path As String
		Get
			If Me.Protocol Is Nothing Then
				Return Me.Fullname
			Else
				Return Me.Name.Split("/"c).Skip(1).Join("/")
			End If
		End Get
	End Property
End Class
