''' <summary>
''' Pairs a host with a service location for one API binding.
''' </summary>
Public Class ApiServiceBinding
  Public Property Host As String
  Public Property ServiceLocation As String
End Class
