' Session start data filled once in the constructor from the environment, the current licence and
' the entry assembly, with the application name taken from the product value's description
' attribute.
Imports Sydadex.Sql

Public Class InitSession
    Implements IInitSession

    Public Property ApplicationName As String Implements IInitSession.ApplicationName
    Public Property ApplicationVersion As String Implements IInitSession.ApplicationVersion
    Public Property LicenceKey As String Implements IInitSession.LicenceKey
    Public Property MachineName As String Implements IInitSession.MachineName
    Public Property UserName As String Implements IInitSession.UserName

    Public Sub New(product As SydadexProducts)
        UserName = Environment.UserName
        ' MachineName holds the user's domain name, not Environment.MachineName.
        MachineName = Environment.UserDomainName
        ' A missing licence leaves LicenceKey as Nothing.
        LicenceKey = TalteTix.Licence?.LicenceKey
        ApplicationVersion = EntryAssembly.VersionDisplayString
        ApplicationName = product.DescriptionAttribute()

    End Sub
End Class
