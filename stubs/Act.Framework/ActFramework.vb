' Stand-in for the CRM's SDK (Act.Framework), not the SDK itself: the CRM host is not rebuilt.
' Plain classes hold only the members that Migrator4Act calls. There are no files:
' ActFramework.LogOn(path) attaches to an in-memory database kept for that path for the life of
' the process. Data that only tests put in lives in plain public lists.
Imports Act.Framework.Activities
Imports Act.Framework.CalendarDelegates
Imports Act.Framework.CustomEntities
Imports Act.Framework.Database
Imports Act.Framework.Histories
Imports Act.Framework.PickLists
Imports Act.Framework.Users

Namespace Act.Framework
    Public Interface IFilterCriteria
    End Interface

    Public Class ActFramework
        Implements IDisposable

        Private Shared ReadOnly Databases As New Dictionary(Of String, ActFramework)(StringComparer.OrdinalIgnoreCase)

        Public Activities As ActivityManager
        Public Histories As HistoryManager
        Public CalendarDelegates As CalendarDelegateManager
        Public Users As UserManager
        Public PickLists As List(Of PickList)
        Public ActivitySeries As Global.Act.Framework.ActivitySeries.ActivitySeriesList
        Public CustomEntities As List(Of CustomEntityDescriptor)

        ''' <summary>Attaches to the database kept for this path, made empty the first time.</summary>
        Public Sub LogOn(ByVal path As String)
            ' The SDK's LogOn also takes a user name and password and refuses a failed logon, but
            ' this stub checks only that the path is not empty and lets any caller in.
            If String.IsNullOrEmpty(path) Then Throw New ArgumentException("A database path is required.", NameOf(path))
            Dim database As ActFramework = Nothing
            SyncLock Databases
                If Not Databases.TryGetValue(path, database) Then
                    database = New ActFramework With {.Activities = New ActivityManager(), .Histories = New HistoryManager(),
                        .CalendarDelegates = New CalendarDelegateManager(), .Users = New UserManager(), .PickLists = New List(Of PickList)(),
                        .ActivitySeries = New Global.Act.Framework.ActivitySeries.ActivitySeriesList(), .CustomEntities = New List(Of CustomEntityDescriptor)()}
                    Databases.Add(path, database)
                End If
            End SyncLock
            Attach(database)
        End Sub

        Public Sub LogOff()
            Attach(New ActFramework())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            LogOff()
        End Sub

        Private Sub Attach(ByVal database As ActFramework)
            Activities = database.Activities
            Histories = database.Histories
            CalendarDelegates = database.CalendarDelegates
            Users = database.Users
            PickLists = database.PickLists
            ActivitySeries = database.ActivitySeries
            CustomEntities = database.CustomEntities
        End Sub
    End Class
End Namespace

Namespace Act.Framework.PickLists
    Public Class PickList
        Public Property Name As String
        Public ReadOnly Property Items As New PickListItemCollection()
    End Class

    Public Class PickListItem
        Public Sub New(ByVal value As String, ByVal description As String)
            Me.Value = value
            Me.Description = description
        End Sub

        Public ReadOnly Property Value As String
        Public ReadOnly Property Description As String
    End Class

    Public Class PickListItemCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As PickListItem
            Get
                Return DirectCast(List(index), PickListItem)
            End Get
        End Property

        Public Function Add(ByVal item As PickListItem) As Integer
            Return List.Add(item)
        End Function
    End Class
End Namespace

Namespace Act.Framework.ComponentModel
    Public Enum AggregationType
        None
        Contact
    End Enum

    Public Class DBFieldDescriptor
    End Class
End Namespace

Namespace Act.Framework.Companies
    Public Class Company
    End Class

    Public Class CompanyList
        Inherits List(Of Company)
    End Class
End Namespace

Namespace Act.Framework.Groups
    Public Class Group
    End Class

    Public Class GroupList
        Inherits List(Of Group)
    End Class
End Namespace

Namespace Act.Framework.SupplementalFiles
    Public Class Attachment
    End Class
End Namespace

Namespace Act.Framework.TimeZone
    Public Class TimeZoneInfo
    End Class
End Namespace

Namespace Act.Framework.Histories
    Public Enum HistoryClearType
        NotCleared
        Cleared
    End Enum

    Public Class HistoryType
        Public Property Name As String
        Public Property Description As String
        Public Property ClearType As HistoryClearType
        Public Property IsDefault As Boolean
    End Class

    Public Class History
        Public Property ID As Guid = Guid.NewGuid()
        Public Property Regarding As String
    End Class

    Public Class HistorySortCriteria
    End Class

    Public Class HistoryList
        Inherits MarshalByValueComponent

        Private ReadOnly items As List(Of History)

        Friend Sub New(ByVal items As List(Of History))
            Me.items = items
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As History
            Get
                Return items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
    End Class

    Public Class HistoryManager
        Public ReadOnly Items As New List(Of History)()
        Public ReadOnly HistoryTypes As New List(Of HistoryType)()

        ''' <summary>A snapshot of all the histories; criteria, company, aggregation and flag are not modelled.</summary>
        Public Function GetHistories(ByVal sortCriteria As HistorySortCriteria(), ByVal company As Companies.Company, ByVal aggregation As ComponentModel.AggregationType, ByVal filterCriteria As IFilterCriteria(), ByVal flag As Boolean) As HistoryList
            Return New HistoryList(New List(Of History)(Items))
        End Function

        ''' <summary>Adds the custom history types whose names are not taken yet.</summary>
        Public Sub AddCustomHistoryTypes(ByVal types As BareCustomHistoryType())
            For Each type In types
                If Not HistoryTypes.Exists(Function(t) t.Name = type.Name) Then
                    HistoryTypes.Add(New HistoryType With {.Name = type.Name, .Description = type.Description, .ClearType = type.ClearType, .IsDefault = type.IsDefault})
                End If
            Next
        End Sub
    End Class
End Namespace

Namespace Act.Framework.CalendarDelegates
    Public Class CalendarDelegateGrantor
        Public Property Name As String
        Public Property AccessorId As Guid
    End Class

    Public Class CalendarDelegateManager
        Public ReadOnly Grantors As New List(Of CalendarDelegateGrantor)()

        Public Function GetCalendarDelegateGrantorByAccessorId(ByVal accessorId As Guid) As CalendarDelegateGrantor
            Return Grantors.Find(Function(g) g.AccessorId = accessorId)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Users
    Public Class User
        Public Property Id As Guid = Guid.NewGuid()
        Public Property MyRecord As Guid
    End Class

    Public Class UserManager
        Public ReadOnly Users As New List(Of Object)()

        Public Function GetUser(ByVal id As Guid) As User
            Return Users.OfType(Of User)().FirstOrDefault(Function(u) u.Id = id)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Activities
    Public Enum ActivityPriority
        Low
        Medium
        High
    End Enum

    Public Class ActivityType
        Public Property Name As String
        Public Property Description As String
        Public Property Image As Image
        Public Property IsActive As Boolean = True
        Public Property ActivityTypeId As Integer
    End Class

    Public Class BareCustomHistoryType
        Public Sub New(ByVal name As String, ByVal description As String, ByVal clearType As Histories.HistoryClearType)
            Me.Name = name
            Me.Description = description
            Me.ClearType = clearType
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property ClearType As Histories.HistoryClearType
        Public Property IsDefault As Boolean
    End Class

    Public Class ActivityRecurSpec
    End Class

    Public Class StatusException
    End Class

    Public Class ActivitySortCriteria
    End Class

    Public Interface IActivityFilterCriteria
    End Interface

    Public Interface IActivity
        ReadOnly Property ActivityId As Guid
    End Interface

    Public Class ActivityContact
        Public Property Key As Guid = Guid.NewGuid()
    End Class

    Public Class ActivityContactCollection
        Inherits List(Of ActivityContact)
    End Class

    Public Class ActivityList
        Inherits List(Of Activity)
    End Class

    ''' <summary>The fields that an activity and its template share; Update copies them all.</summary>
    Public MustInherit Class ActivityBase
        Public Property ActivityId As Guid
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property Type As ActivityType
        Public Property Regarding As String
        Public Property Details As String
        Public Property Location As String
        Public Property IsPrivate As Boolean
        Public Property Priority As ActivityPriority
        Public Property BannerColor As Color
        Public Property UseAllDayBanner As Boolean
        Public Property Organizer As CalendarDelegates.CalendarDelegateGrantor
        Public Property RecurSpec As ActivityRecurSpec
        Public Property ActivityTimeZone As TimeZone.TimeZoneInfo
        Public Property IsCleared As Boolean
        Public Property IsEvent As Boolean
        Public Property IsTimeless As Boolean
        Public Property CreateUserId As Guid
        Public Property RecordManagerId As Guid
        Public Property ActivityContacts As New ActivityContactCollection()
        Public Property Companies As New Companies.CompanyList()
        Public Property Groups As New Groups.GroupList()
        Public Property Attachment As SupplementalFiles.Attachment

        Public Sub SetRecordManagerID(ByVal id As Guid)
            RecordManagerId = id
        End Sub

        Friend Sub CopyTo(ByVal target As ActivityBase)
            For Each field In GetType(ActivityBase).GetProperties()
                field.SetValue(target, field.GetValue(Me))
            Next
        End Sub
    End Class

    Public Class Activity
        Inherits ActivityBase
        Implements IActivity

        Public Property ScheduledBy As String
        Public Property ClearedDates As Date() = {}
        Public Property AlarmClearedDates As Date() = {}
        Public Property DeletedDates As Date() = {}
        Public Property StatusExceptions As StatusException() = {}

        Private ReadOnly Property IActivity_ActivityId As Guid Implements IActivity.ActivityId
            Get
                Return ActivityId
            End Get
        End Property

        Public ReadOnly Property OrganizeUserId As Guid
            Get
                Return If(Organizer Is Nothing, Guid.Empty, Organizer.AccessorId)
            End Get
        End Property

        Public ReadOnly Property HasAttachment As Boolean
            Get
                Return Attachment IsNot Nothing
            End Get
        End Property

        Public Function GetCompanies() As Companies.CompanyList
            Return Companies
        End Function

        Public Function GetGroups() As Groups.GroupList
            Return Groups
        End Function
    End Class

    Public Class ActivityTemplate
        Inherits ActivityBase

        Private ReadOnly manager As ActivityManager

        Public Sub New(ByVal manager As ActivityManager)
            Me.manager = manager
        End Sub

        Public Sub SetCreateUserID(ByVal id As Guid)
            CreateUserId = id
        End Sub

        Public Sub SetCompanies(ByVal companies As Companies.CompanyList)
            Me.Companies = companies
        End Sub

        Public Sub SetGroups(ByVal groups As Groups.GroupList)
            Me.Groups = groups
        End Sub

        ''' <summary>Adds the activity the first time, and changes it after.</summary>
        Public Sub Update()
            If Type Is Nothing Then Throw New InvalidOperationException("An activity needs an activity type.")
            Dim activity = manager.Activities.Find(Function(a) a.ActivityId = ActivityId AndAlso ActivityId <> Guid.Empty)
            If activity Is Nothing Then
                ActivityId = Guid.NewGuid()
                activity = New Activity()
                manager.Activities.Add(activity)
            End If
            CopyTo(activity)
        End Sub
    End Class

    Public Class ActivityManager
        Public ReadOnly ActivityTypes As New List(Of ActivityType)()
        Public ReadOnly Activities As New ActivityList()

        Public Function GetActivityType(ByVal name As String) As ActivityType
            Return ActivityTypes.Find(Function(t) t.Name = name)
        End Function

        Public Function GetActivityTypes(ByVal includeInactive As Boolean) As List(Of ActivityType)
            Return ActivityTypes.FindAll(Function(t) includeInactive OrElse t.IsActive)
        End Function

        ''' <summary>The activities that start between the two dates, earliest first.</summary>
        Public Function GetActivityList(ByVal sortCriteria As ActivitySortCriteria, ByVal filterCriteria As IActivityFilterCriteria(), ByVal startDate As Date, ByVal endDate As Date) As ActivityList
            ' The sort and filter arguments are ignored in this stub, so every activity starting
            ' in the date range comes back in start-time order, whereas the SDK applies both.
            Dim list As New ActivityList()
            list.AddRange(Activities.Where(Function(a) a.StartTime >= startDate AndAlso a.StartTime <= endDate).OrderBy(Function(a) a.StartTime))
            Return list
        End Function

        Public Function GetActivityInstancesByActivityId(ByVal activityIds As Guid()) As ActivityList
            Dim list As New ActivityList()
            list.AddRange(Activities.Where(Function(a) activityIds.Contains(a.ActivityId)))
            Return list
        End Function

        Public Sub SetActivityExceptions(ByVal activity As IActivity, ByVal clearedDates As Date(), ByVal alarmClearedDates As Date(), ByVal deletedDates As Date(), ByVal statusExceptions As StatusException())
            Dim stored = Activities.Find(Function(a) a.ActivityId = activity.ActivityId)
            stored.ClearedDates = clearedDates
            stored.AlarmClearedDates = alarmClearedDates
            stored.DeletedDates = deletedDates
            stored.StatusExceptions = statusExceptions
        End Sub
    End Class
End Namespace

Namespace Act.Framework.ActivitySeries
    Public Enum AnchorOffsetPeriod
        Days
        Weeks
        Months
    End Enum

    Public Class ActivitySeriesItem
        Public Property Key As Guid = Guid.NewGuid()
        Public Property AnchorOffset As Integer
        Public Property AnchorOffsetPeriod As AnchorOffsetPeriod
        Public Property Regarding As String
        Public Property ActivityContacts As New Activities.ActivityContactCollection()
        Public Property BannerColor As Color
        Public Property Duration As Integer
        Public Property IsAlarmed As Boolean
        Public Property IsNoWeekends As Boolean
        Public Property IsTimeless As Boolean
        Public Property LeadMinutes As Integer
        Public Property Organizer As CalendarDelegates.CalendarDelegateGrantor
        Public Property Priority As Activities.ActivityPriority
        Public Property Type As Activities.ActivityType
    End Class

    Public Class ActivitySeriesItemList
        Inherits List(Of ActivitySeriesItem)

        ''' <summary>Returns the index that the item is added at.</summary>
        Public Shadows Function Add(ByVal item As ActivitySeriesItem) As Integer
            MyBase.Add(item)
            Return Count - 1
        End Function
    End Class

    Public Class ActivitySeries
        Public Property Key As Guid = Guid.NewGuid()
        Public Property Name As String
        Public Property IsPrivate As Boolean
        Public Property Description As String
        Public Property ManagerName As String
        Public ReadOnly Property Items As New ActivitySeriesItemList()
    End Class

    Public Class ActivitySeriesList
        Inherits List(Of ActivitySeries)
    End Class
End Namespace

Namespace Act.Framework.MetaData
    Public Enum DataTypeEnum
        Character
        Number
        [Date]
    End Enum

    Public Class DataType
        Public Property DataTypeEnum As DataTypeEnum
    End Class

    Public Class Column
        Public Property CalcDefinition As String
        Public Property CalcDisplay As String
        Public Property DataType As New DataType()
    End Class
End Namespace

Namespace Act.Framework.Database
    Public Enum FieldDataType
        Character
        Number
        [Date]
    End Enum

    Public Class FieldDescriptor
        Inherits ComponentModel.DBFieldDescriptor

        Public Property Id As Guid = Guid.NewGuid()
        Public Property Name As String
        Public Property FieldDataType As FieldDataType
        Public Property Column As New MetaData.Column()
    End Class

    Public Class FieldDescriptorCollection
        Inherits ReadOnlyCollectionBase

        Public Sub New(ByVal fields As IEnumerable(Of FieldDescriptor))
            InnerList.AddRange(fields.ToArray())
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As FieldDescriptor
            Get
                Return DirectCast(InnerList(index), FieldDescriptor)
            End Get
        End Property
    End Class
End Namespace

Namespace Act.Framework.CustomEntities
    Public Enum ParentEntity
        Contact
        Company
        Group
    End Enum

    ''' <summary>A custom entity, its fields and its records, the rows of a DataTable.</summary>
    Public Class CustomEntityDescriptor
        Public Property Name As String
        Public Property DisplayName As String
        Public Property ParentEntity As ParentEntity
        Public Property Description As String
        Public ReadOnly Fields As New List(Of FieldDescriptor)()
        Public ReadOnly Records As New DataTable()

        ''' <summary>A field is a column of the records; a calculated one computes its definition.</summary>
        Public Sub AddField(ByVal field As FieldDescriptor)
            Fields.Add(field)
            Dim column = Records.Columns.Add(field.Name, {GetType(String), GetType(Decimal), GetType(Date)}(field.FieldDataType))
            If Not String.IsNullOrEmpty(field.Column.CalcDefinition) Then column.Expression = field.Column.CalcDefinition
        End Sub
    End Class

    Public Class CustomSubEntity
        Public Property Row As DataRow
    End Class
End Namespace

Namespace Act.Framework.MutableEntities
    Public MustInherit Class MutableEntityManager
        Protected MustOverride ReadOnly Property Fields As List(Of FieldDescriptor)

        Public Function GetFieldDescriptors() As FieldDescriptorCollection
            Return New FieldDescriptorCollection(Fields)
        End Function
    End Class
End Namespace

Namespace Act.Framework.CustomEntities
    Public Class CustomEntityManager(Of T As {CustomSubEntity, New})
        Inherits MutableEntities.MutableEntityManager

        Public Sub New(ByVal entity As CustomEntityDescriptor)
            ManagedEntity = entity
        End Sub

        Public ReadOnly Property ManagedEntity As CustomEntityDescriptor

        Protected Overrides ReadOnly Property Fields As List(Of FieldDescriptor)
            Get
                Return ManagedEntity.Fields
            End Get
        End Property

        ''' <summary>The records that match a DataTable filter expression; an empty one takes all.</summary>
        Public Function GetSubEntities(ByVal filter As String) As Global.Act.Shared.Collections.DataList(Of T)
            Dim list As New Global.Act.Shared.Collections.DataList(Of T)()
            For Each row In ManagedEntity.Records.Select(filter)
                list.Add(New T With {.Row = row})
            Next
            Return list
        End Function
    End Class
End Namespace

Namespace Act.[Shared].Collections
    Public Class DataList(Of T)
        Inherits List(Of T)
    End Class
End Namespace
