' Declares a typed map of nine tables in the norteren schema. CatalogDatabase holds one nested
' table object per mapping, and each table object holds one SqlColumn per column. Each SqlColumn
' is built from the column's name as a string and a .NET type that says whether the value can be
' Nothing. Field initializers create every table object with the enclosing database passed in, so
' all of them exist once either constructor finishes, and read-only properties hand them out
' unchanged. Callers reach a column by going from the database to a table property and then to a
' column property; no code here runs a query itself.
Imports ValmeZo
Imports Sydadex.Sql


Namespace Global.Sydadex.API.Norteren

''' <summary>
''' CatalogDatabase exposes one typed table object per mapped table. Three of those objects (Users,
''' Owners, IssueAuthors) describe the same norteren.Users table.
''' </summary>
Public Class CatalogDatabase : Inherits SqlDatabase
#Disable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' The #Disable Warning above turns off the IDE1006 naming-style check only for the nine fields
    ''' before the matching #Enable Warning. Each initializer passes Me, which binds every table
    ''' object to this CatalogDatabase. VB runs these initializers inside each constructor, right
    ''' after the base constructor call returns, so the base constructor always runs before any
    ''' table object exists.
    ''' </summary>
    Private _Calendars As New CalendarsTable(Me)
    Private _Dedication As New DedicationTable(Me)
    Private _Events As New EventsTable(Me)
    Private _Followers As New FollowersTable(Me)
    Private _Issues As New IssuesTable(Me)
    Private _LastEvent As New LastEventTable(Me)
    ''' <summary>
    ''' Users, Owners and IssueAuthors are three separate objects even though their classes carry
    ''' the same Description. They share no SqlColumn instances: Users.UserName and Owners.UserName
    ''' are two different objects that hold the same name string.
    ''' </summary>
    Private _Users As New UsersTable(Me)
    Private _Owners As New OwnersTable(Me)
    Private _IssueAuthors As New IssueAuthorsTable(Me)

#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Forwards to the base constructor with no data source. The table fields above are still
    ''' created afterwards, exactly as in the other constructor, so the table properties never
    ''' return Nothing for want of a connection.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Passes the connection to SqlDatabase as given and keeps no reference to it here. Any use of
    ''' the data source is left to the base class and to the table objects, which reach it only
    ''' through the Me they were built with.
    ''' </summary>
    Public Sub New(ByVal connection As Sql.IDataSource)
        MyBase.New(connection)
    End Sub

    ''' <summary>
    ''' Every table property returns the field set during construction, and no code here assigns
    ''' these fields again. Repeated reads therefore give the same object, and each CatalogDatabase
    ''' instance owns its own set of table objects, not shared with any other instance.
    ''' </summary>
    Public ReadOnly Property Calendars As CalendarsTable
        Get
            Return _Calendars
        End Get
    End Property

    Public ReadOnly Property Dedication As DedicationTable
        Get
            Return _Dedication
        End Get
    End Property

    Public ReadOnly Property Events As EventsTable
        Get
            Return _Events
        End Get
    End Property

    Public ReadOnly Property Followers As FollowersTable
        Get
            Return _Followers
        End Get
    End Property

    Public ReadOnly Property Issues As IssuesTable
        Get
            Return _Issues
        End Get
    End Property

    Public ReadOnly Property LastEvent As LastEventTable
        Get
            Return _LastEvent
        End Get
    End Property

    Public ReadOnly Property Users As UsersTable
        Get
            Return _Users
        End Get
    End Property

    Public ReadOnly Property Owners As OwnersTable
        Get
            Return _Owners
        End Get
    End Property

    Public ReadOnly Property IssueAuthors As IssueAuthorsTable
        Get
            Return _IssueAuthors
        End Get
    End Property

    ''' <summary>
    ''' The Description string is the only place in this class that names the schema and table; the
    ''' class name does not have to match it, as the three classes mapped to norteren.Users show.
    ''' CalendarsTable declares eighteen columns, each exposed through one read-only property.
    ''' </summary>
    <Description("norteren.Calendars")>
    Public Class CalendarsTable : Inherits SqlTable
        ''' <summary>
        ''' Each column is built from a literal name string, and here every string equals its
        ''' property name. Renaming the property or field leaves the string, and so the mapped
        ''' column name, unchanged. Editing only the string changes the mapped column with no
        ''' compile error, because nothing checks the two against each other.
        ''' </summary>
        Private _NorterenId As New SqlColumn(Of String)("NorterenId")
        Private _Owner As New SqlColumn(Of String)("Owner")
        Private _TimeZone As New SqlColumn(Of String)("TimeZone")
        Private _Name As New SqlColumn(Of String)("Name")
        Private _ShortName As New SqlColumn(Of String)("ShortName")
        Private _Color As New SqlColumn(Of String)("Color")
        Private _Logo As New SqlColumn(Of String)("Logo")
        Private _Description As New SqlColumn(Of String)("Description")
        Private _GithubOwner As New SqlColumn(Of String)("GithubOwner")
        Private _RepositoryName As New SqlColumn(Of String)("RepositoryName")
        ''' <summary>
        ''' FechaAlta and FechaModificacion are typed Date?, so their type admits Nothing. The same
        ''' pair with the same type recurs in EventsTable, FollowersTable and all three
        ''' norteren.Users views. DedicationTable, IssuesTable and LastEventTable do not declare
        ''' them.
        ''' </summary>
        Private _FechaAlta As New SqlColumn(Of Date?)("FechaAlta")
        Private _FechaModificacion As New SqlColumn(Of Date?)("FechaModificacion")
        ''' <summary>
        ''' IsPrivate is a plain Boolean, not Boolean? like Followers.Following, so its type has
        ''' only two states. Changing it to Boolean? would change the type every caller of the
        ''' IsPrivate property receives.
        ''' </summary>
        Private _IsPrivate As New SqlColumn(Of Boolean)("IsPrivate")
        Private _Token As New SqlColumn(Of String)("Token")
        Private _SupportUrl As New SqlColumn(Of String)("SupportUrl")
        Private _Server As New SqlColumn(Of String)("Server")
        Private _RepositoryLocation As New SqlColumn(Of String)("RepositoryLocation")
        Private _CronoAiServer As New SqlColumn(Of String)("CronoAiServer")

        ''' <summary>
        ''' Forwards the owning database to SqlTable and does nothing else. The columns come from
        ''' the field initializers, which VB runs after this base call; the same holds for every
        ''' table constructor below.
        ''' </summary>
        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        ''' <summary>
        ''' NorterenId is a String in six of the nine tables: Calendars, Dedication, Events,
        ''' Followers, Issues and LastEvent. The three norteren.Users views do not declare it.
        ''' </summary>
        Public ReadOnly Property NorterenId As SqlColumn(Of String)
            Get
                Return _NorterenId
            End Get
        End Property

        Public ReadOnly Property Owner As SqlColumn(Of String)
            Get
                Return _Owner
            End Get
        End Property

        Public ReadOnly Property TimeZone As SqlColumn(Of String)
            Get
                Return _TimeZone
            End Get
        End Property

        Public ReadOnly Property Name As SqlColumn(Of String)
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property ShortName As SqlColumn(Of String)
            Get
                Return _ShortName
            End Get
        End Property

        Public ReadOnly Property Color As SqlColumn(Of String)
            Get
                Return _Color
            End Get
        End Property

        Public ReadOnly Property Logo As SqlColumn(Of String)
            Get
                Return _Logo
            End Get
        End Property

        ''' <summary>
        ''' This property's name, Description, matches the attribute on the class, but the two are
        ''' unrelated. The property returns the Description column, typed String like most columns
        ''' in this table.
        ''' </summary>
        Public ReadOnly Property Description As SqlColumn(Of String)
            Get
                Return _Description
            End Get
        End Property

        Public ReadOnly Property GithubOwner As SqlColumn(Of String)
            Get
                Return _GithubOwner
            End Get
        End Property

        Public ReadOnly Property RepositoryName As SqlColumn(Of String)
            Get
                Return _RepositoryName
            End Get
        End Property

        Public ReadOnly Property FechaAlta As SqlColumn(Of Date?)
            Get
                Return _FechaAlta
            End Get
        End Property

        Public ReadOnly Property FechaModificacion As SqlColumn(Of Date?)
            Get
                Return _FechaModificacion
            End Get
        End Property

        Public ReadOnly Property IsPrivate As SqlColumn(Of Boolean)
            Get
                Return _IsPrivate
            End Get
        End Property

        Public ReadOnly Property Token As SqlColumn(Of String)
            Get
                Return _Token
            End Get
        End Property

        Public ReadOnly Property SupportUrl As SqlColumn(Of String)
            Get
                Return _SupportUrl
            End Get
        End Property

        Public ReadOnly Property Server As SqlColumn(Of String)
            Get
                Return _Server
            End Get
        End Property

        Public ReadOnly Property RepositoryLocation As SqlColumn(Of String)
            Get
                Return _RepositoryLocation
            End Get
        End Property

        Public ReadOnly Property CronoAiServer As SqlColumn(Of String)
            Get
                Return _CronoAiServer
            End Get
        End Property

    End Class

    ''' <summary>
    ''' DedicationTable maps to norteren.Dedication. Each entry ties a NorterenId and a UserName to
    ''' a Date, a DedicationType and an optional link and message.
    ''' </summary>
    <Description("norteren.Dedication")>
    Public Class DedicationTable : Inherits SqlTable
        ''' <summary>
        ''' Id is a non-nullable Integer, while DedicationId beside it is a String. They are two
        ''' separate columns, so a value held in one cannot be compared with or stand in for the
        ''' other without conversion.
        ''' </summary>
        Private _Id As New SqlColumn(Of Integer)("Id")
        Private _DedicationId As New SqlColumn(Of String)("DedicationId")
        Private _NorterenId As New SqlColumn(Of String)("NorterenId")
        ''' <summary>
        ''' The field needs no brackets, but the matching property below has to be written [Date].
        ''' Date is a VB keyword, and the brackets let it be used as a member name.
        ''' </summary>
        Private _Date As New SqlColumn(Of Date?)("Date")
        Private _UserName As New SqlColumn(Of String)("UserName")
        Private _DedicationType As New SqlColumn(Of String)("DedicationType")
        Private _Url As New SqlColumn(Of String)("Url")
        ''' <summary>
        ''' The column string keeps a lower-case n in RepositoryFullname, and the property name
        ''' repeats that exact casing.
        ''' </summary>
        Private _RepositoryFullname As New SqlColumn(Of String)("RepositoryFullname")
        Private _Message As New SqlColumn(Of String)("Message")

        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property Id As SqlColumn(Of Integer)
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property DedicationId As SqlColumn(Of String)
            Get
                Return _DedicationId
            End Get
        End Property

        Public ReadOnly Property NorterenId As SqlColumn(Of String)
            Get
                Return _NorterenId
            End Get
        End Property

        ''' <summary>
        ''' The brackets escape the keyword Date so the declaration compiles. The value type is
        ''' Date? as in the field above, so this column also admits Nothing.
        ''' </summary>
        Public ReadOnly Property [Date] As SqlColumn(Of Date?)
            Get
                Return _Date
            End Get
        End Property

        Public ReadOnly Property UserName As SqlColumn(Of String)
            Get
                Return _UserName
            End Get
        End Property

        Public ReadOnly Property DedicationType As SqlColumn(Of String)
            Get
                Return _DedicationType
            End Get
        End Property

        Public ReadOnly Property Url As SqlColumn(Of String)
            Get
                Return _Url
            End Get
        End Property

        Public ReadOnly Property RepositoryFullname As SqlColumn(Of String)
            Get
                Return _RepositoryFullname
            End Get
        End Property

        Public ReadOnly Property Message As SqlColumn(Of String)
            Get
                Return _Message
            End Get
        End Property

    End Class

    ''' <summary>
    ''' EventsTable maps to norteren.Events. It carries both a String NorterenId and an Integer
    ''' Calendars_Id.
    ''' </summary>
    <Description("norteren.Events")>
    Public Class EventsTable : Inherits SqlTable
        ''' <summary>
        ''' Id is a String here, whereas DedicationTable's Id is an Integer. A key read from one
        ''' table therefore cannot be used against the other's Id without conversion.
        ''' </summary>
        Private _Id As New SqlColumn(Of String)("Id")
        Private _NorterenId As New SqlColumn(Of String)("NorterenId")
        Private _Name As New SqlColumn(Of String)("Name")
        Private _TimeZone As New SqlColumn(Of String)("TimeZone")
        ''' <summary>
        ''' StartDate and EndDate use DateTimeOffset?, which stores the UTC offset with the value;
        ''' for example, 10:00 +02:00 keeps its +02:00. FechaAlta below uses Date?, which carries no
        ''' offset. The separate TimeZone string column is not tied to either by any code here.
        ''' </summary>
        Private _StartDate As New SqlColumn(Of DateTimeOffset?)("StartDate")
        Private _EndDate As New SqlColumn(Of DateTimeOffset?)("EndDate")
        Private _Status As New SqlColumn(Of String)("Status")
        Private _LogUrl As New SqlColumn(Of String)("LogUrl")
        ''' <summary>
        ''' Calendars_Id is a separate column from NorterenId. It is an Integer? while NorterenId is
        ''' a String, so the two cannot stand in for each other in a filter or join.
        ''' </summary>
        Private _Calendars_Id As New SqlColumn(Of Integer?)("Calendars_Id")
        Private _FechaAlta As New SqlColumn(Of Date?)("FechaAlta")
        Private _FechaModificacion As New SqlColumn(Of Date?)("FechaModificacion")
        ''' <summary>
        ''' Content and ContentType are both plain Strings, and no code here links one to the other.
        ''' Any pairing of a value with its type is left to the callers that read these columns.
        ''' </summary>
        Private _Content As New SqlColumn(Of String)("Content")
        Private _ContentType As New SqlColumn(Of String)("ContentType")

        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property Id As SqlColumn(Of String)
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property NorterenId As SqlColumn(Of String)
            Get
                Return _NorterenId
            End Get
        End Property

        Public ReadOnly Property Name As SqlColumn(Of String)
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property TimeZone As SqlColumn(Of String)
            Get
                Return _TimeZone
            End Get
        End Property

        Public ReadOnly Property StartDate As SqlColumn(Of DateTimeOffset?)
            Get
                Return _StartDate
            End Get
        End Property

        Public ReadOnly Property EndDate As SqlColumn(Of DateTimeOffset?)
            Get
                Return _EndDate
            End Get
        End Property

        Public ReadOnly Property Status As SqlColumn(Of String)
            Get
                Return _Status
            End Get
        End Property

        Public ReadOnly Property LogUrl As SqlColumn(Of String)
            Get
                Return _LogUrl
            End Get
        End Property

        Public ReadOnly Property Calendars_Id As SqlColumn(Of Integer?)
            Get
                Return _Calendars_Id
            End Get
        End Property

        Public ReadOnly Property FechaAlta As SqlColumn(Of Date?)
            Get
                Return _FechaAlta
            End Get
        End Property

        Public ReadOnly Property FechaModificacion As SqlColumn(Of Date?)
            Get
                Return _FechaModificacion
            End Get
        End Property

        Public ReadOnly Property Content As SqlColumn(Of String)
            Get
                Return _Content
            End Get
        End Property

        Public ReadOnly Property ContentType As SqlColumn(Of String)
            Get
                Return _ContentType
            End Get
        End Property

    End Class

    ''' <summary>
    ''' FollowersTable maps to norteren.Followers. Each row links a UserName to a NorterenId with a
    ''' role and a nullable Following flag.
    ''' </summary>
    <Description("norteren.Followers")>
    Public Class FollowersTable : Inherits SqlTable
        ''' <summary>
        ''' Both columns used to link a user to a NorterenId are plain Strings, and neither is
        ''' marked as a key anywhere in this mapping.
        ''' </summary>
        Private _UserName As New SqlColumn(Of String)("UserName")
        Private _NorterenId As New SqlColumn(Of String)("NorterenId")
        ''' <summary>
        ''' Following is Boolean?, so it has three states: True, False and Nothing. In a VB If
        ''' condition, a Boolean? holding Nothing counts as False, so a plain If cannot tell Nothing
        ''' apart from False.
        ''' </summary>
        Private _Following As New SqlColumn(Of Boolean?)("Following")
        Private _UserRole As New SqlColumn(Of String)("UserRole")
        Private _FechaAlta As New SqlColumn(Of Date?)("FechaAlta")
        Private _FechaModificacion As New SqlColumn(Of Date?)("FechaModificacion")

        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property UserName As SqlColumn(Of String)
            Get
                Return _UserName
            End Get
        End Property

        Public ReadOnly Property NorterenId As SqlColumn(Of String)
            Get
                Return _NorterenId
            End Get
        End Property

        Public ReadOnly Property Following As SqlColumn(Of Boolean?)
            Get
                Return _Following
            End Get
        End Property

        Public ReadOnly Property UserRole As SqlColumn(Of String)
            Get
                Return _UserRole
            End Get
        End Property

        Public ReadOnly Property FechaAlta As SqlColumn(Of Date?)
            Get
                Return _FechaAlta
            End Get
        End Property

        Public ReadOnly Property FechaModificacion As SqlColumn(Of Date?)
            Get
                Return _FechaModificacion
            End Get
        End Property

    End Class

    ''' <summary>
    ''' IssuesTable maps to norteren.Issues. CreationDate is required, and ClosedDate is nullable.
    ''' </summary>
    <Description("norteren.Issues")>
    Public Class IssuesTable : Inherits SqlTable
        ''' <summary>
        ''' IssueId is a String, and IssueNumber below is a separate Integer?. The type lets a row
        ''' hold an IssueId with no IssueNumber; for example, IssueNumber can be Nothing while
        ''' IssueId has a value.
        ''' </summary>
        Private _IssueId As New SqlColumn(Of String)("IssueId")
        Private _NorterenId As New SqlColumn(Of String)("NorterenId")
        Private _Source As New SqlColumn(Of String)("Source")
        Private _IssueNumber As New SqlColumn(Of Integer?)("IssueNumber")
        Private _Title As New SqlColumn(Of String)("Title")
        Private _Url As New SqlColumn(Of String)("Url")
        Private _CreationDate As New SqlColumn(Of DateTimeOffset)("CreationDate")
        Private _ClosedDate As New SqlColumn(Of DateTimeOffset?)("ClosedDate")
        ''' <summary>
        ''' Author is a plain String. No code here links it to a column of IssueAuthorsTable or any
        ''' other norteren.Users view; any such join is up to the query that uses these columns.
        ''' </summary>
        Private _Author As New SqlColumn(Of String)("Author")
        Private _Description As New SqlColumn(Of String)("Description")
        Private _SourceKey As New SqlColumn(Of String)("SourceKey")

        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property IssueId As SqlColumn(Of String)
            Get
                Return _IssueId
            End Get
        End Property

        Public ReadOnly Property NorterenId As SqlColumn(Of String)
            Get
                Return _NorterenId
            End Get
        End Property

        Public ReadOnly Property Source As SqlColumn(Of String)
            Get
                Return _Source
            End Get
        End Property

        Public ReadOnly Property IssueNumber As SqlColumn(Of Integer?)
            Get
                Return _IssueNumber
            End Get
        End Property

        Public ReadOnly Property Title As SqlColumn(Of String)
            Get
                Return _Title
            End Get
        End Property

        Public ReadOnly Property Url As SqlColumn(Of String)
            Get
                Return _Url
            End Get
        End Property

        Public ReadOnly Property CreationDate As SqlColumn(Of DateTimeOffset)
            Get
                Return _CreationDate
            End Get
        End Property

        Public ReadOnly Property ClosedDate As SqlColumn(Of DateTimeOffset?)
            Get
                Return _ClosedDate
            End Get
        End Property

        Public ReadOnly Property Author As SqlColumn(Of String)
            Get
                Return _Author
            End Get
        End Property

        Public ReadOnly Property Description As SqlColumn(Of String)
            Get
                Return _Description
            End Get
        End Property

        Public ReadOnly Property SourceKey As SqlColumn(Of String)
            Get
                Return _SourceKey
            End Get
        End Property

    End Class

    ''' <summary>
    ''' LastEventTable repeats the names and types of EventsTable's NorterenId, Id, Name, TimeZone,
    ''' StartDate, EndDate, Status and LogUrl. A type change on one of those Events columns has to
    ''' be mirrored here to keep the two in step.
    ''' </summary>
    <Description("norteren.LastEvent")>
    Public Class LastEventTable : Inherits SqlTable
        ''' <summary>
        ''' LastEventTable declares none of EventsTable's Calendars_Id, FechaAlta,
        ''' FechaModificacion, Content or ContentType. Those values cannot be read through LastEvent
        ''' and have to come from the Events mapping.
        ''' </summary>
        Private _NorterenId As New SqlColumn(Of String)("NorterenId")
        Private _Id As New SqlColumn(Of String)("Id")
        Private _Name As New SqlColumn(Of String)("Name")
        Private _TimeZone As New SqlColumn(Of String)("TimeZone")
        Private _StartDate As New SqlColumn(Of DateTimeOffset?)("StartDate")
        Private _EndDate As New SqlColumn(Of DateTimeOffset?)("EndDate")
        Private _Status As New SqlColumn(Of String)("Status")
        Private _LogUrl As New SqlColumn(Of String)("LogUrl")

        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property NorterenId As SqlColumn(Of String)
            Get
                Return _NorterenId
            End Get
        End Property

        Public ReadOnly Property Id As SqlColumn(Of String)
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property Name As SqlColumn(Of String)
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property TimeZone As SqlColumn(Of String)
            Get
                Return _TimeZone
            End Get
        End Property

        Public ReadOnly Property StartDate As SqlColumn(Of DateTimeOffset?)
            Get
                Return _StartDate
            End Get
        End Property

        Public ReadOnly Property EndDate As SqlColumn(Of DateTimeOffset?)
            Get
                Return _EndDate
            End Get
        End Property

        Public ReadOnly Property Status As SqlColumn(Of String)
            Get
                Return _Status
            End Get
        End Property

        Public ReadOnly Property LogUrl As SqlColumn(Of String)
            Get
                Return _LogUrl
            End Get
        End Property

    End Class

    ''' <summary>
    ''' UsersTable maps to norteren.Users but exposes only the first seven columns. Use OwnersTable
    ''' or IssueAuthorsTable to reach the rest.
    ''' </summary>
    <Description("norteren.Users")>
    Public Class UsersTable : Inherits SqlTable
        ''' <summary>
        ''' Each of the seven columns here has the same name string and type in OwnersTable and
        ''' IssueAuthorsTable. For example, Mail is a String and FechaAlta a Date? in all three
        ''' classes.
        ''' </summary>
        Private _UserName As New SqlColumn(Of String)("UserName")
        Private _Name As New SqlColumn(Of String)("Name")
        Private _ShortName As New SqlColumn(Of String)("ShortName")
        Private _Mail As New SqlColumn(Of String)("Mail")
        Private _FechaAlta As New SqlColumn(Of Date?)("FechaAlta")
        Private _FechaModificacion As New SqlColumn(Of Date?)("FechaModificacion")
        ''' <summary>
        ''' Token is the last column UsersTable declares. The other two views repeat these seven
        ''' columns in the same order and then add their own.
        ''' </summary>
        Private _Token As New SqlColumn(Of String)("Token")

        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property UserName As SqlColumn(Of String)
            Get
                Return _UserName
            End Get
        End Property

        Public ReadOnly Property Name As SqlColumn(Of String)
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property ShortName As SqlColumn(Of String)
            Get
                Return _ShortName
            End Get
        End Property

        Public ReadOnly Property Mail As SqlColumn(Of String)
            Get
                Return _Mail
            End Get
        End Property

        Public ReadOnly Property FechaAlta As SqlColumn(Of Date?)
            Get
                Return _FechaAlta
            End Get
        End Property

        Public ReadOnly Property FechaModificacion As SqlColumn(Of Date?)
            Get
                Return _FechaModificacion
            End Get
        End Property

        Public ReadOnly Property Token As SqlColumn(Of String)
            Get
                Return _Token
            End Get
        End Property

    End Class

    ''' <summary>
    ''' OwnersTable maps to the same norteren.Users table as UsersTable. It also declares
    ''' CurrentTask, WorkTime, BreakTime, CurrentDedication and SoundEnabled, which UsersTable
    ''' leaves out. A column rename or type change on norteren.Users has to be made here, in
    ''' UsersTable and in IssueAuthorsTable alike.
    ''' </summary>
    <Description("norteren.Users")>
    Public Class OwnersTable : Inherits SqlTable
        Private _UserName As New SqlColumn(Of String)("UserName")
        Private _Name As New SqlColumn(Of String)("Name")
        Private _ShortName As New SqlColumn(Of String)("ShortName")
        Private _Mail As New SqlColumn(Of String)("Mail")
        Private _FechaAlta As New SqlColumn(Of Date?)("FechaAlta")
        Private _FechaModificacion As New SqlColumn(Of Date?)("FechaModificacion")
        Private _Token As New SqlColumn(Of String)("Token")
        Private _CurrentTask As New SqlColumn(Of String)("CurrentTask")
        ''' <summary>
        ''' WorkTime and BreakTime are non-nullable Doubles, unlike the Date? columns above, so
        ''' their type has no Nothing state. A value of 0 is an ordinary number, not an absent one.
        ''' </summary>
        Private _WorkTime As New SqlColumn(Of Double)("WorkTime")
        Private _BreakTime As New SqlColumn(Of Double)("BreakTime")
        Private _CurrentDedication As New SqlColumn(Of String)("CurrentDedication")
        ''' <summary>
        ''' SoundEnabled is a two-state Boolean like Calendars.IsPrivate, not a three-state Boolean?
        ''' like Followers.Following.
        ''' </summary>
        Private _SoundEnabled As New SqlColumn(Of Boolean)("SoundEnabled")

        ''' <summary>
        ''' Binds this table to whatever SqlDatabase it receives. CatalogDatabase always passes Me,
        ''' so its Owners object reaches the same database as the other eight table objects.
        ''' </summary>
        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        ''' <summary>
        ''' Owners.UserName and IssueAuthors.UserName are distinct SqlColumn instances held by
        ''' distinct table objects, even though both name the UserName column of norteren.Users.
        ''' </summary>
        Public ReadOnly Property UserName As SqlColumn(Of String)
            Get
                Return _UserName
            End Get
        End Property

        Public ReadOnly Property Name As SqlColumn(Of String)
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property ShortName As SqlColumn(Of String)
            Get
                Return _ShortName
            End Get
        End Property

        Public ReadOnly Property Mail As SqlColumn(Of String)
            Get
                Return _Mail
            End Get
        End Property

        Public ReadOnly Property FechaAlta As SqlColumn(Of Date?)
            Get
                Return _FechaAlta
            End Get
        End Property

        Public ReadOnly Property FechaModificacion As SqlColumn(Of Date?)
            Get
                Return _FechaModificacion
            End Get
        End Property

        Public ReadOnly Property Token As SqlColumn(Of String)
            Get
                Return _Token
            End Get
        End Property

        Public ReadOnly Property CurrentTask As SqlColumn(Of String)
            Get
                Return _CurrentTask
            End Get
        End Property

        Public ReadOnly Property WorkTime As SqlColumn(Of Double)
            Get
                Return _WorkTime
            End Get
        End Property

        Public ReadOnly Property BreakTime As SqlColumn(Of Double)
            Get
                Return _BreakTime
            End Get
        End Property

        Public ReadOnly Property CurrentDedication As SqlColumn(Of String)
            Get
                Return _CurrentDedication
            End Get
        End Property

        Public ReadOnly Property SoundEnabled As SqlColumn(Of Boolean)
            Get
                Return _SoundEnabled
            End Get
        End Property

    End Class

    ''' <summary>
    ''' IssueAuthorsTable also maps to norteren.Users and has exactly the same columns and types as
    ''' OwnersTable. The two classes are independent copies, so an edit to one is not picked up by
    ''' the other.
    ''' </summary>
    <Description("norteren.Users")>
    Public Class IssueAuthorsTable : Inherits SqlTable
        ''' <summary>
        ''' The field list matches OwnersTable line for line: twelve columns, in the same order,
        ''' with the same name strings and types. A side-by-side comparison of the two classes
        ''' should differ only in the class name.
        ''' </summary>
        Private _UserName As New SqlColumn(Of String)("UserName")
        Private _Name As New SqlColumn(Of String)("Name")
        Private _ShortName As New SqlColumn(Of String)("ShortName")
        Private _Mail As New SqlColumn(Of String)("Mail")
        Private _FechaAlta As New SqlColumn(Of Date?)("FechaAlta")
        Private _FechaModificacion As New SqlColumn(Of Date?)("FechaModificacion")
        Private _Token As New SqlColumn(Of String)("Token")
        Private _CurrentTask As New SqlColumn(Of String)("CurrentTask")
        Private _WorkTime As New SqlColumn(Of Double)("WorkTime")
        Private _BreakTime As New SqlColumn(Of Double)("BreakTime")
        Private _CurrentDedication As New SqlColumn(Of String)("CurrentDedication")
        Private _SoundEnabled As New SqlColumn(Of Boolean)("SoundEnabled")

        ''' <summary>
        ''' Same forwarding as OwnersTable's constructor; CatalogDatabase passes Me, so this object
        ''' shares the database but none of its column objects with Users and Owners.
        ''' </summary>
        Public Sub New(ByVal db As SqlDatabase)
            MyBase.New(db)
        End Sub

        Public ReadOnly Property UserName As SqlColumn(Of String)
            Get
                Return _UserName
            End Get
        End Property

        Public ReadOnly Property Name As SqlColumn(Of String)
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property ShortName As SqlColumn(Of String)
            Get
                Return _ShortName
            End Get
        End Property

        Public ReadOnly Property Mail As SqlColumn(Of String)
            Get
                Return _Mail
            End Get
        End Property

        Public ReadOnly Property FechaAlta As SqlColumn(Of Date?)
            Get
                Return _FechaAlta
            End Get
        End Property

        Public ReadOnly Property FechaModificacion As SqlColumn(Of Date?)
            Get
                Return _FechaModificacion
            End Get
        End Property

        Public ReadOnly Property Token As SqlColumn(Of String)
            Get
                Return _Token
            End Get
        End Property

        Public ReadOnly Property CurrentTask As SqlColumn(Of String)
            Get
                Return _CurrentTask
            End Get
        End Property

        Public ReadOnly Property WorkTime As SqlColumn(Of Double)
            Get
                Return _WorkTime
            End Get
        End Property

        Public ReadOnly Property BreakTime As SqlColumn(Of Double)
            Get
                Return _BreakTime
            End Get
        End Property

        Public ReadOnly Property CurrentDedication As SqlColumn(Of String)
            Get
                Return _CurrentDedication
            End Get
        End Property

        Public ReadOnly Property SoundEnabled As SqlColumn(Of Boolean)
            Get
                ' The value returned is the IssueAuthors copy of SoundEnabled. Code holding
                ' Owners.SoundEnabled has a different object with the same name string and the
                ' same Boolean type.
                Return _SoundEnabled
            End Get
        End Property

    End Class

End Class

End Namespace
