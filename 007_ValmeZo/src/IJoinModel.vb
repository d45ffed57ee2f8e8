Public Interface IJoinModel

    ''' <summary>
    ''' The name matches IForeignKey.IsNullable, but the two interfaces share nothing else.
    ''' </summary>
    Property IsNullable As Boolean

End Interface
