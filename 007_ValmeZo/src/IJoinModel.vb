Public Interface IJoinModel

    ''' <summary>
    ''' The name matches IForeignKey.IsNullable, but the two interfaces share nothing else.
    ''' </summary>
    Property IsNullable As Boolean
    ''' <summary>
    ''' The table the join points at (the referenced table of a foreign key).
    ''' </summary>
    ReadOnly Property ParentName As String

End Interface
