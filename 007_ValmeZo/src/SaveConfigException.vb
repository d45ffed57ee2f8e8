''' <summary>
''' It is lanched when an exception is produced while saving the common configuration.
''' </summary>
Public Class SaveConfigException : Inherits Sql.SydadexException

    Sub New(filename As IO.FileSystemInfo, inner As Exception)
        ' filename must not be Nothing, because its FullName is added to the message after the
        ' localized error text.
        MyBase.New(Language.Literals.ErrorWhileSavingConfiguration & ": " & filename.FullName, inner)
    End Sub

End Class
