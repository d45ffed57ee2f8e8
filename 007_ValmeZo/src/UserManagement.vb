Imports ValmeZoCS
Imports Sydadex.Sql

''' <summary>
''' Proporciona los métodos necesarios para consultar los datos de usuarios, grupos de usuario y sus
''' relaciones que están disponibles en el Data Warehouse SydadexFrame
''' </summary>
Public Class UserManagement
    Public ReadOnly Property Connection As IDataSource
    Public ReadOnly Property Users As UsersTableInfo
    Public ReadOnly Property Groups As UserGroupsTableInfo
    Public ReadOnly Property Memberships As MembershipsTableInfo

    ''' <summary>
    ''' True only when all three table infos were found.
    ''' </summary>
    Public ReadOnly Property IsCorrectlyConfigured As Boolean
        Get
            Return Users IsNot Nothing AndAlso Groups IsNot Nothing AndAlso Memberships IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Crea una instancia de la clase asociada a un DW SydadexFrame 
    ''' </summary>
    ''' <param name="ds">Fuente de datos</param>
    Public Sub New(ds As IDataSource)
        Connection = ds
        ' Any of these may be Nothing. IsCorrectlyConfigured and the checks before each membership
        ' delete depend on that.
        Users = Connection.GetUsersTableInfo
        Groups = Connection.GetUserGroupsTableInfo
        Memberships = Connection.GetMembershipsTableInfo
    End Sub

    Public ReadOnly Property ExitsUsersTable As Boolean
        Get
            ' False both when the info is missing and when it has no table name.
            Return Users?.TableName IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ExitsGroupsTable As Boolean
        Get
            Return Groups?.TableName IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ExitsMembershipsTable As Boolean
        Get
            Return Memberships?.TableName IsNot Nothing
        End Get
    End Property


    ''' <summary>
    ''' Inserta un registro nuevo en el maestro Users del DW SydadexFrame
    ''' </summary>
    ''' <param name="user">Usuario</param>
    Public Sub CreateUser(user As DwhUser)
        Dim insert As New InsertBuilder(Users.TableId)
        insert.AddColumn(Users.UserIdColumn, user.Name)
        insert.AddColumn(Users.UserNameColumn, user.FullName)
        insert.AddColumn(Users.UserEmailColumn, user.UserEmail)
        insert.AddColumn(Users.ActiveColumn, user.Active)
        insert.AddColumn(Users.IsAdminColumn, user.IsAdmin)
        insert.ExecuteNonQuery(Connection)
    End Sub

    ''' <summary>
    ''' Actualiza un registro existente en el maestro Users del DW SydadexFrame
    ''' </summary>
    ''' <param name="user">Usuario</param>
    Public Sub UpdateUser(user As DwhUser)
        Dim update As New UpdateBuilder(Users.TableId)
        ' Rows are matched by user identifier, so the identifier itself cannot be changed here.
        ' The other four columns are all rewritten.
        update.AddKeyColumn(Users.UserIdColumn, user.Name)
        update.AddColumn(Users.UserNameColumn, user.FullName)
        update.AddColumn(Users.UserEmailColumn, user.UserEmail)
        update.AddColumn(Users.ActiveColumn, user.Active)
        update.AddColumn(Users.IsAdminColumn, user.IsAdmin)
        update.ExecuteNonQuery(Connection)
    End Sub

    ''' <summary>
    ''' Elimina un registro del maestro de Users del DW SydadexFrame
    ''' </summary>
    ''' <param name="user">Usuario</param>
    Public Sub DeleteUser(user As DwhUser)

        ' Serialized once and used as a literal in both delete conditions.
        Dim userId As String = user.Name.SydadexSerialize

        ' Memberships go first so none is left pointing at a removed user. Without a Memberships
        ' table, only the user row is removed.
        If Memberships IsNot Nothing Then
            Connection.DeleteTable(Memberships.TableId, $"{Memberships.UserIdColumn}={userId}")
        End If
        Connection.DeleteTable(Users.TableId, $"{Users.UserIdColumn}={userId}")
    End Sub

    ''' <summary>
    ''' Elimina un registro del maestro de User_Groups del DW. Tambien elimina las asignaciones asociadas
    ''' a los usuarios de ese grupo desde el maestro Memberships
    ''' </summary>
    ''' <param name="group">Grupo a eliminar</param>
    Public Sub DeleteGroup(group As DwhGroup)

        Dim groupId As String = group.Name.SydadexSerialize

        ' Memberships go first so none is left pointing at a removed group.
        If Memberships IsNot Nothing Then
            Connection.DeleteTable(Memberships.TableId, $"{Memberships.GroupIdColumn}={groupId}")
        End If
        Connection.DeleteTable(Groups.TableId, $"{Groups.GroupIdColumn}={groupId}")
    End Sub

    ''' <summary>
    ''' Inserta un registro nuevo en el maestro User_Groups del DW SydadexFrame
    ''' </summary>
    ''' <param name="group">Grupo de usuario</param>
    Public Sub CreateGroup(group As DwhGroup)
        Dim insert As New InsertBuilder(Groups.TableId)
        insert.AddColumn(Groups.GroupIdColumn, group.Name)
        ' A group with no ParentId is treated as a root by GetRootGroups.
        insert.AddColumn(Groups.ParentIdColumn, group.ParentId)
        insert.ExecuteNonQuery(Connection)
    End Sub

    ''' <summary>
    ''' Asigna un usuario a un grupo. Inserta un registro en el maestro Memberships, indicando usuario y grupo.
    ''' </summary>
    ''' <param name="group">Grupo</param>
    ''' <param name="user">Usuario</param>
    Public Sub AddMembership(group As DwhGroup, user As DwhUser)
        Dim insert As New InsertBuilder(Memberships.TableId)
        insert.AddColumn(Memberships.GroupIdColumn, group.Name)
        insert.AddColumn(Memberships.UserIdColumn, user.Name)
        insert.ExecuteNonQuery(Connection)
    End Sub

    ''' <summary>
    ''' Elimina un registro del maestro Memberships, el cual asocia un usuario con un grupo.
    ''' Esta operación hace que el usuario deje de pertenecer al grupo.
    ''' </summary>
    ''' <param name="mbm">Asignación usuario-grupo</param>
    Public Sub DeleteMembership(mbm As DwhMembership)
        ' A null membership reaches the string overload as Nothing, which deletes nothing.
        DeleteMembership(mbm?.GroupId, mbm?.UserId)
    End Sub

    ''' <summary>
    ''' Elimina un registro del maestro Memberships, el cual asocia un usuario a un grupo.
    ''' Esta operación hace que el usuario deje de pertenecer al grupo.
    ''' </summary>
    ''' <param name="group">Grupo</param>
    ''' <param name="user">Usuario</param>
    Public Sub DeleteMembership(group As DwhGroup, user As DwhUser)
        ' A null group or user deletes nothing.
        DeleteMembership(group?.Name, user?.Name)
    End Sub

    ''' <summary>
    ''' Elimina un registro del maestro Memberships, el cual asocia un usuario a un grupo.
    ''' Esta operación hace que el usuario deje de pertenecer al grupo.
    ''' </summary>
    ''' <param name="groupId">Identificador único del grupo</param>
    ''' <param name="userId">Identificador único del usuario</param>
    Public Sub DeleteMembership(groupId As String, userId As String)
        ' With either identifier missing nothing is deleted, so the condition always names exactly
        ' one group and one user.
        If groupId Is Nothing OrElse userId Is Nothing Then Exit Sub
        Dim cond As String = $"{Memberships.GroupIdColumn}={groupId.SydadexSerialize} And {Memberships.UserIdColumn}={userId.SydadexSerialize}".NoTranslate
        Connection.DeleteTable(Memberships.TableId, cond)
    End Sub

#Region "Consultas"
    ''' <summary>
    ''' Determina si existe el usuario en el maestro Users en el DW SydadexFrame.
    ''' Si usa el identificador de usuario, no el nombre completo.
    ''' </summary>
    ''' <param name="userId">Identificador único de usuario</param>
    Friend Function ExistsUser(userId As String) As Boolean
        Return GetUser(userId) IsNot Nothing
    End Function

    ''' <summary>
    ''' Busca un usuario a partir de su identificador en el maestro Users del DW SydadexFrame.
    ''' </summary>
    ''' <param name="userId">Identificador único de usuario</param>
    ''' <returns>El usuario o Nothing si no existiera</returns>
    Public Function GetUser(userId As String) As DwhUser
        ' SingleOrDefault gives Nothing when no row matches and throws when more than one does, so
        ' UserId must be unique.
        Dim row = Connection.ExecuteQuery($"SELECT * FROM Sydadex$Users WHERE UserId={userId.SydadexSerialize}").DataRows.SingleOrDefault
        If row Is Nothing Then Return Nothing
        Return New DwhUser(row)
    End Function

    ''' <summary>
    ''' Busca un grupo a partir de su identificador en el maestro User_Groups del DW SydadexFrame.
    ''' </summary>
    ''' <param name="groupId">Identificador único del grupo</param>
    ''' <returns>El grupo o Nothing si no existiera</returns>
    Public Function GetGroup(groupId As String) As DwhGroup
        ' Throws if GroupId is not unique, and gives Nothing when it is missing.
        Dim row = Connection.ExecuteQuery($"SELECT * FROM Sydadex$UserGroups WHERE GroupId={groupId.SydadexSerialize}").DataRows.SingleOrDefault
        If row Is Nothing Then Return Nothing
        Return New DwhGroup(row)
    End Function

    ''' <summary>
    ''' Determina si el grupo no tiene ningún usuario.
    ''' </summary>
    ''' <param name="group">Grupo</param>
    Public Function IsEmptyGroup(group As DwhGroup) As Boolean
        Return IsEmptyGroup(group.Name)
    End Function

    ''' <summary>
    ''' Determina si el grupo no tiene ningún usuario.
    ''' </summary>
    ''' <param name="groupId">Identificador único del grupo</param>
    Public Function IsEmptyGroup(groupId As String) As Boolean
        ' Counts only direct memberships, so a group whose users all sit in subgroups is still
        ' empty.
        Return GetUsersFromGroup(groupId).IsEmpty
    End Function

    ''' <summary>
    ''' Busca todos los usuarios que pertenecen a un grupo.
    ''' </summary>
    ''' <param name="groupId">Identificador único del grupo</param>
    ''' <returns>Usuarios del grupo</returns>
    Friend Function GetUsersFromGroup(groupId As String) As IEnumerable(Of DwhUser)
        ' A semi join returns each user at most once, even if the membership is stored twice, and
        ' only with Users columns. Only direct members are returned, not members of subgroups.
        Dim comm As String = $"SELECT * 
                                            FROM Sydadex$Users
                                            SEMI JOIN (SELECT * FROM Sydadex$Memberships WHERE GroupId={groupId.SydadexSerialize}) grupos USING UserId"
        Return Connection.ExecuteQuery(comm).DataRows.Select(Function(row) New DwhUser(row)).ToList
    End Function

    ''' <summary>
    ''' Busca todos los grupos a los que pertenece un usuario.
    ''' </summary>
    ''' <param name="userId">Identificador único del usuario</param>
    ''' <returns>Grupos del usuario</returns>
    Friend Function GetGroupsFromUser(userId As String) As IEnumerable(Of DwhGroup)
        ' Returns each group at most once, with only UserGroups columns.
        Dim comm As String = $"SELECT * 
                                            FROM Sydadex$UserGroups
                                            SEMI JOIN (SELECT * FROM Sydadex$Memberships WHERE UserId={userId.SydadexSerialize}) grupos USING GroupId"
        Return Connection.ExecuteQuery(comm).DataRows.Select(Function(row) New DwhGroup(row)).ToList
    End Function

    ''' <summary>
    ''' Busca todos los usuarios definidos en el DW.
    ''' </summary>
    Public Function AllUsers() As IEnumerable(Of DwhUser)
        ' Returns an empty array without querying when no Users table is configured.
        If Users Is Nothing Then Return Array.Empty(Of DwhUser)
        Return Connection.ExecuteQuery("SELECT * FROM Sydadex$Users").DataRows.Select(Function(row) New DwhUser(row)).ToList
    End Function

    ''' <summary>
    ''' Busca todos los grupos de usuario definidos en el DW.
    ''' </summary>
    Public ReadOnly Property AllGroups As IEnumerable(Of DwhGroup)
        Get
            Return Connection.ExecuteQuery("SELECT * FROM Sydadex$UserGroups").DataRows.Select(Function(row) New DwhGroup(row)).ToList
        End Get
    End Property

    ''' <summary>
    ''' Busca todas las pertenencias de usuarios a grupos.
    ''' </summary>
    Public ReadOnly Property AllMemberships As IEnumerable(Of DwhMembership)
        Get
            Return Connection.ExecuteQuery("SELECT * FROM Sydadex$Memberships").DataRows.Select(Function(row) New DwhMembership(row)).ToList
        End Get
    End Property

    ''' <summary>
    ''' Busca las pertenencias a grupos de un determinado usuario que están definidas el DW
    ''' </summary>
    ''' <param name="user">Usuario</param>
    Public Function GetUserMemberships(user As DwhUser) As IEnumerable(Of DwhMembership)
        Return GetUserMemberships(user?.Name)
    End Function

    ''' <summary>
    ''' Busca las pertenencias a grupos un determinado usuario que están definidas el DW.
    ''' </summary>
    ''' <param name="userId">Identificador único del usuario</param>
    Public Function GetUserMemberships(userId As String) As IEnumerable(Of DwhMembership)
        ' A null identifier gives Nothing rather than an empty list.
        If userId Is Nothing Then Return Nothing
        Dim comm As String = $"SELECT * FROM Sydadex$Memberships WHERE UserId={userId.SydadexSerialize}"
        Return Connection.ExecuteQuery(comm).DataRows.Select(Function(row) New DwhMembership(row)).ToList
    End Function

    ''' <summary>
    ''' Busca una determinada pertenecia a un grupo que está definida en el DW
    ''' </summary>
    Public Function GetMembership(membership As DwhMembership) As Object
        ' Nothing when the pair is not stored. It throws if the same user and group pair is stored
        ' more than once.
        Return GetUserMemberships(membership.UserId).EmptyIfNull.Where(Function(m) m.GroupId = membership.GroupId).SingleOrDefault
    End Function

    ''' <summary>
    ''' Busca todos los grupos raiz que están definidos en el DW.
    ''' </summary>
    Public ReadOnly Property AllRootGroups As IEnumerable(Of DwhGroup)
        Get
            ' Loads users, groups and memberships once each for the whole tree.
            Dim dwhUsers = AllUsers()
            Return GetRootGroups(dwhUsers)
        End Get
    End Property

    ''' <summary>
    ''' Busca todos los grupos raiz que están definidos en el DW.
    ''' </summary>
    Public Function GetRootGroups(allUsers As IEnumerable(Of DwhUser)) As IEnumerable(Of DwhGroup)

        ' These must stay materialized lists. SetHierarchy filters them for every group, and the
        ' loop check compares group instances, so every lookup has to return the same objects.
        Dim dwhGroups = Me.AllGroups
        Dim dwhMemberships = Me.AllMemberships

        ' Only groups with no ParentId are roots. A group whose ParentId names a group that does
        ' not exist belongs to no tree.
        Dim roots = dwhGroups.Where(Function(g) g.ParentId Is Nothing).ToList
        For Each g In roots
            g.SetHierarchy(dwhGroups, allUsers, dwhMemberships)
        Next

        ' Each root carries its whole subtree through Subgroups. A loop below any root throws
        ' SydadexException before anything is returned.
        Return roots
    End Function

#End Region

End Class
