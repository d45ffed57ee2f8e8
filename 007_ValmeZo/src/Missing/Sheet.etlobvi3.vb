Imports Sydadex.Sql

' Sheet's implementation of ISheet.Guid/Name (the SDL interface a sheet is written through): its Guid and Name.
Partial Public Class Sheet

    Private Property ISheet_Guid As String Implements ISheet.Guid
        Get
            Return Guid
        End Get
        Set(value As String)
            Guid = value
        End Set
    End Property

    Private Property ISheet_Name As String Implements ISheet.Name
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
        End Set
    End Property

End Class
