Partial Public Class ActiveDirectoryGroup

    ''' <summary>
    ''' The groups under this one at any depth, each group before its own subgroups.
    ''' </summary>
    Public ReadOnly Property AllGroups As IEnumerable(Of ActiveDirectoryGroup)
        Get
            Return Groups.SelectMany(Function(g) {g}.Concat(g.AllGroups)).ToList
        End Get
    End Property

    ''' <summary>
    ''' The users of this group and of all the groups under it.
    ''' </summary>
    Public Function AllUsers() As IEnumerable(Of ActiveDirectoryUser)
        Return Users.Concat(AllGroups.SelectMany(Function(g) g.Users)).ToList
    End Function

End Class
