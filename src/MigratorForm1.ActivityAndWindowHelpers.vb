' Wraps single member accesses on Act framework activity objects, calendar delegates, users,
' licensing, reflection, file version data and this form's controls in shared methods that take
' and return Object, so callers can pass values around untyped. Most methods cast their first
' argument with DirectCast to the one type they need and then read, write or call one member. A
' wrong type therefore raises InvalidCastException, and Nothing raises NullReferenceException at
' the member access. Activity readers mostly cast to Activity while setters mostly cast to
' ActivityTemplate, so a value read from one object can be written onto a template and then saved
' through CommitUpdate. The methods keep no state of their own.
Imports System.IO
Imports Act.Framework
Imports Act.Framework.Schema
Imports Act.Framework.Utilities
Imports Act.Framework.Activities
Imports System.Reflection
Imports Act.Framework.TimeZone
Imports Act.Framework.Groups
Imports Act.Framework.Articles
Imports Act.Framework.Users
Imports Act.Framework.Roles
Imports Act.Framework.SystemAdmin
Imports TimeZoneInfo = Act.Framework.TimeZone.TimeZoneInfo
Imports Act.Framework.CalendarDelegates
Imports Act.Framework.Companies
Imports Act.Framework.CustomTables
Imports Act.Framework.SupplementalFiles
Imports DeployLX.Licensing.v5
Imports Act.Framework.Financial

Partial Public Class MigratorForm1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the date on the template unchanged; no time-zone adjustment is made here, so any
    ''' conversion must happen before the call.
    ''' </summary>
    Friend Shared Sub SetActivityEndTime(ByVal item As Object, ByVal value As Date)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).EndTime = value
    End Sub
    ''' <summary>
    ''' The Object result can be handed to SetTemplateType, which casts it back to ActivityType.
    ''' </summary>
    Friend Shared Function ReadActivityType(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).Type
    End Function
    ''' <summary>
    ''' The value must be a String or Nothing; any other type fails the DirectCast instead of being
    ''' converted to text.
    ''' </summary>
    Friend Shared Function LookUpActivityType(ByVal item As Object, ByVal value As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityManager).GetActivityType(DirectCast(value, String))
    End Function
    ''' <summary>
    ''' Accepts the results of ReadActivityType, ReadTemplateType or LookUpActivityType, which all
    ''' hand the type around as Object.
    ''' </summary>
    Friend Shared Sub SetTemplateType(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Type = CType(value, Act.Framework.Activities.ActivityType)
    End Sub
    Friend Shared Function ReadTemplateType(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityTemplate).Type
    End Function
    ''' <summary>
    ''' The Boolean is passed straight to GetActivityTypes; its meaning belongs to that method, not
    ''' to this wrapper.
    ''' </summary>
    Friend Shared Function LookUpActivityTypes(ByVal item As Object, ByVal value As Boolean) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityManager).GetActivityTypes(value)
    End Function
    ''' <summary>
    ''' DirectCast to String means a non-string value, such as a number, throws rather than being
    ''' turned into text; the same holds for SetDetails and SetLocation.
    ''' </summary>
    Friend Shared Sub SetRegarding(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Regarding = DirectCast(value, String)
    End Sub
    Friend Shared Sub SetDetails(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Details = DirectCast(value, String)
    End Sub
    Friend Shared Function ReadDetails(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).Details
    End Function
    ''' <summary>
    ''' Unlike ReadDetails and ReadLocation, this reads through ActivityTemplate, so the argument
    ''' must be a template or a type deriving from it.
    ''' </summary>
    Friend Shared Function ReadRegarding(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityTemplate).Regarding
    End Function
    Friend Shared Function ReadLocation(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).Location
    End Function
    Friend Shared Sub SetLocation(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Location = DirectCast(value, String)
    End Sub
    ''' <summary>
    ''' Returns a Boolean directly rather than Object, so it can feed SetIsPrivate without any cast.
    ''' </summary>
    Friend Shared Function ReadIsPrivate(ByVal item As Object) As Boolean
        Return DirectCast(item, Act.Framework.Activities.Activity).IsPrivate
    End Function
    Friend Shared Sub SetIsPrivate(ByVal item As Object, ByVal value As Boolean)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).IsPrivate = value
    End Sub
    Friend Shared Function ReadPriority(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).Priority
    End Function
    ''' <summary>
    ''' CType converts the Object from ReadPriority back to ActivityPriority before assigning it to
    ''' the template.
    ''' </summary>
    Friend Shared Sub SetPriority(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Priority = CType(value, Act.Framework.Activities.ActivityPriority)
    End Sub
    Friend Shared Function ReadBannerColor(ByVal item As Object) As Color
        Return DirectCast(item, Act.Framework.Activities.Activity).BannerColor
    End Function
    Friend Shared Sub SetBannerColor(ByVal item As Object, ByVal value As Color)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).BannerColor = value
    End Sub
    Friend Shared Function ReadUseAllDayBanner(ByVal item As Object) As Boolean
        Return DirectCast(item, Act.Framework.Activities.Activity).UseAllDayBanner
    End Function
    Friend Shared Sub SetUseAllDayBanner(ByVal item As Object, ByVal value As Boolean)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).UseAllDayBanner = value
    End Sub
    ''' <summary>
    ''' Reads the calendar delegate object from a framework instance. LookUpGrantorByAccessorId
    ''' needs a CalendarDelegateManager as its item.
    ''' </summary>
    Friend Shared Function ReadCalendarDelegates(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.ActFramework).CalendarDelegates
    End Function
    ''' <summary>
    ''' The organizing user's Guid can be passed to LookUpGrantorByAccessorId to obtain a grantor,
    ''' and that grantor is what SetOrganizer expects.
    ''' </summary>
    Friend Shared Function ReadOrganizeUserId(ByVal item As Object) As Guid
        Return DirectCast(item, Act.Framework.Activities.Activity).OrganizeUserId
    End Function
    Friend Shared Function LookUpGrantorByAccessorId(ByVal item As Object, ByVal value As Guid) As Object
        Return DirectCast(item, Act.Framework.CalendarDelegates.CalendarDelegateManager).GetCalendarDelegateGrantorByAccessorId(value)
    End Function
    ''' <summary>
    ''' Only a CalendarDelegateGrantor, such as one from LookUpGrantorByAccessorId or ReadOrganizer,
    ''' passes this cast.
    ''' </summary>
    Friend Shared Sub SetOrganizer(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Organizer = CType(value, Act.Framework.CalendarDelegates.CalendarDelegateGrantor)
    End Sub
    Friend Shared Function ReadTemplateOrganizer(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityTemplate).Organizer
    End Function
    Friend Shared Function ReadOrganizer(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).Organizer
    End Function
    ''' <summary>
    ''' The recurrence spec comes back as Object and is cast back to ActivityRecurSpec by
    ''' SetRecurSpec.
    ''' </summary>
    Friend Shared Function ReadRecurSpec(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).RecurSpec
    End Function
    Friend Shared Sub SetRecurSpec(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).RecurSpec = CType(value, Act.Framework.Activities.ActivityRecurSpec)
    End Sub
    Friend Shared Function ReadScheduledBy(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).ScheduledBy
    End Function
    ''' <summary>
    ''' Casts to ActivityBase rather than ActivityTemplate, so any object built on that base is
    ''' accepted. The id is applied through SetRecordManagerID, not a property.
    ''' </summary>
    Friend Shared Sub SetRecordManagerId(ByVal item As Object, ByVal value As Guid)
        DirectCast(item, Act.Framework.Activities.ActivityBase).SetRecordManagerID(value)
    End Sub
    Friend Shared Function ReadActivityTimeZone(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).ActivityTimeZone
    End Function
    ''' <summary>
    ''' The cast names Act.Framework.TimeZone.TimeZoneInfo, the type this file aliases as
    ''' TimeZoneInfo, so a System.TimeZoneInfo from the runtime is rejected with
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetActivityTimeZone(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).ActivityTimeZone = CType(value, Act.Framework.TimeZone.TimeZoneInfo)
    End Sub
    Friend Shared Sub SetIsCleared(ByVal item As Object, ByVal value As Boolean)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).IsCleared = value
    End Sub
    Friend Shared Function ReadIsEvent(ByVal item As Object) As Boolean
        Return DirectCast(item, Act.Framework.Activities.Activity).IsEvent
    End Function
    Friend Shared Sub SetIsEvent(ByVal item As Object, ByVal value As Boolean)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).IsEvent = value
    End Sub
    Friend Shared Function ReadIsTimeless(ByVal item As Object) As Boolean
        Return DirectCast(item, Act.Framework.Activities.Activity).IsTimeless
    End Function
    Friend Shared Sub SetIsTimeless(ByVal item As Object, ByVal value As Boolean)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).IsTimeless = value
    End Sub
    ''' <summary>
    ''' The creator's Guid can be looked up with LookUpUser and reapplied to a template through
    ''' ApplyCreateUserId.
    ''' </summary>
    Friend Shared Function ReadCreateUserId(ByVal item As Object) As Guid
        Return DirectCast(item, Act.Framework.Activities.Activity).CreateUserId
    End Function
    Friend Shared Function LookUpUser(ByVal item As Object, ByVal value As Guid) As Object
        Return DirectCast(item, Act.Framework.Users.UserManager).GetUser(value)
    End Function
    ''' <summary>
    ''' The creator is set through the SetCreateUserID method, not a property assignment.
    ''' </summary>
    Friend Shared Sub ApplyCreateUserId(ByVal item As Object, ByVal value As Guid)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).SetCreateUserID(value)
    End Sub
    Friend Shared Function ReadActivityContacts(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).ActivityContacts
    End Function
    ''' <summary>
    ''' Gives the upper bound for GetContactAt: valid indexes run from 0 to Count - 1, so a
    ''' collection with 3 contacts is read at 0, 1 and 2.
    ''' </summary>
    Friend Shared Function CountActivityContacts(ByVal item As Object) As Integer
        Return DirectCast(item, Act.Framework.Activities.ActivityContactCollection).Count
    End Function
    ''' <summary>
    ''' Casts to Activity, not ActivityTemplate, so it replaces the contact collection on an
    ''' existing activity. SetTemplateContacts does the same for a template.
    ''' </summary>
    Friend Shared Sub SetActivityContacts(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.Activity).ActivityContacts = DirectCast(value, Act.Framework.Activities.ActivityContactCollection)
    End Sub
    Friend Shared Sub SetTemplateContacts(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).ActivityContacts = DirectCast(value, Act.Framework.Activities.ActivityContactCollection)
    End Sub
    Friend Shared Function ReadTemplateContacts(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityTemplate).ActivityContacts
    End Function
    ''' <summary>
    ''' GetCompanies returns the activity's companies as Object. ApplyCompanies requires that value
    ''' to be a CompanyList, and ApplyGroups likewise requires a GroupList.
    ''' </summary>
    Friend Shared Function ReadCompanies(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).GetCompanies()
    End Function
    Friend Shared Sub ApplyCompanies(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).SetCompanies(DirectCast(value, Act.Framework.Companies.CompanyList))
    End Sub
    Friend Shared Function ReadGroups(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).GetGroups()
    End Function
    Friend Shared Sub ApplyGroups(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).SetGroups(DirectCast(value, Act.Framework.Groups.GroupList))
    End Sub
    Friend Shared Function ReadHasAttachment(ByVal item As Object) As Boolean
        Return DirectCast(item, Act.Framework.Activities.Activity).HasAttachment
    End Function
    ''' <summary>
    ''' Returns Object so it can go straight to SetAttachment. That method casts it back to the Act
    ''' SupplementalFiles Attachment type.
    ''' </summary>
    Friend Shared Function ReadAttachment(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).Attachment
    End Function
    Friend Shared Sub SetAttachment(ByVal item As Object, ByVal value As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Attachment = DirectCast(value, Act.Framework.SupplementalFiles.Attachment)
    End Sub
    ''' <summary>
    ''' The setters in this file only assign properties on the template; this is the call here that
    ''' asks the template to update itself.
    ''' </summary>
    Friend Shared Sub CommitUpdate(ByVal item As Object)
        DirectCast(item, Act.Framework.Activities.ActivityTemplate).Update()
    End Sub
    ''' <summary>
    ''' Alarm-cleared dates, deleted dates and status exceptions are read separately.
    ''' ApplyActivityExceptions takes them all together.
    ''' </summary>
    Friend Shared Function ReadAlarmClearedDates(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).AlarmClearedDates
    End Function
    Friend Shared Function ReadDeletedDates(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).DeletedDates
    End Function
    Friend Shared Function ReadStatusExceptions(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Activities.Activity).StatusExceptions
    End Function
    ''' <summary>
    ''' Hands all exception lists to the manager in one call. Each Object must really be a Date() or
    ''' StatusException() array, or Nothing; a List or other collection fails its DirectCast.
    ''' </summary>
    Friend Shared Sub ApplyActivityExceptions(ByVal item As Object, ByVal activity As Object, ByVal clearedDates As Object, ByVal alarmClearedDates As Object, ByVal deletedDates As Object, ByVal statusExceptions As Object)
        DirectCast(item, Act.Framework.Activities.ActivityManager).SetActivityExceptions(DirectCast(activity, Act.Framework.Activities.IActivity), DirectCast(clearedDates, Date()), DirectCast(alarmClearedDates, Date()), DirectCast(deletedDates, Date()), DirectCast(statusExceptions, Act.Framework.Activities.StatusException()))
    End Sub
    ''' <summary>
    ''' Reads the id through ActivityTemplate, so it works on a template before or after
    ''' CommitUpdate.
    ''' </summary>
    Friend Shared Function ReadActivityId(ByVal item As Object) As Guid
        Return DirectCast(item, Act.Framework.Activities.ActivityTemplate).ActivityId
    End Function
    Friend Shared Function ReadUsers(ByVal item As Object) As Object
        Return DirectCast(item, Act.Framework.Users.UserManager).Users
    End Function
    ''' <summary>
    ''' Only a List(Of Object) passes this cast. A List(Of Guid) or an array throws
    ''' InvalidCastException, because generic lists are not covariant.
    ''' </summary>
    Friend Shared Function CountItems(ByVal item As Object) As Integer
        Return DirectCast(item, List(Of Object)).Count
    End Function
    ''' <summary>
    ''' Each User exposes MyRecord as a Guid; ReadUsers supplies the users to read it from.
    ''' </summary>
    Friend Shared Function ReadMyRecord(ByVal item As Object) As Guid
        Return DirectCast(item, Act.Framework.Users.User).MyRecord
    End Function
    Friend Shared Function GetContactAt(ByVal item As Object, ByVal index As Integer) As Object
        Return DirectCast(item, Act.Framework.Activities.ActivityContactCollection)(index)
    End Function
    ''' <summary>
    ''' Paired with GetContactAt, this turns each entry of an ActivityContactCollection into its
    ''' Guid key.
    ''' </summary>
    Friend Shared Function ReadContactKey(ByVal item As Object) As Guid
        Return DirectCast(item, Act.Framework.Activities.ActivityContact).Key
    End Function
    ''' <summary>
    ''' Forwards to the ValueProvider's own GetValue. The same pattern holds for the timestamp and
    ''' the four positional getters below.
    ''' </summary>
    Friend Shared Function ReadWrappedValue(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1.ValueProvider).GetValue()
    End Function
    Friend Shared Function ReadWrappedTimestamp(ByVal item As Object) As DateTimeOffset
        Return DirectCast(item, MigratorForm1.ValueProvider).GetTimestamp()
    End Function
    ''' <summary>
    ''' Logs off the given ActFramework. eevAnpHafxLRSNbae0i disposes that same instance, so logging
    ''' off belongs before it.
    ''' </summary>
    Friend Shared Sub LogOffFramework(ByVal item As Object)
        DirectCast(item, Act.Framework.ActFramework).LogOff()
    End Sub
    ''' <summary>
    ''' Casts to ActFramework and disposes it. After this, LogOffFramework should not be called on
    ''' the same object.
    ''' </summary>
    Friend Shared Sub eevAnpHafxLRSNbae0i(ByVal item As Object)
        DirectCast(item, Act.Framework.ActFramework).Dispose()
    End Sub
    ''' <summary>
    ''' CStr formats with the current culture, so 1234.5 becomes "1234.5" under en-US and "1234,5"
    ''' under de-DE. The text is returned as Object.
    ''' </summary>
    Friend Shared Function ConvertDoubleToText(ByVal value As Double) As Object
        Return CStr(value)
    End Function
    Friend Shared Function ReadWrappedFirst(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1.ValueProvider).GetFirst()
    End Function
    Friend Shared Function ReadWrappedSecond(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1.ValueProvider).GetSecond()
    End Function
    Friend Shared Function ReadWrappedThird(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1.ValueProvider).GetThird()
    End Function
    Friend Shared Function ReadWrappedFourth(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1.ValueProvider).GetFourth()
    End Function
    ''' <summary>
    ''' IsTerminating is True when the runtime will end the process after the UnhandledException
    ''' event returns.
    ''' </summary>
    Friend Shared Function ReadIsTerminating(ByVal item As Object) As Boolean
        Return DirectCast(item, UnhandledExceptionEventArgs).IsTerminating
    End Function
    ''' <summary>
    ''' Takes no argument. The returned instance is the kind of item InitializeLicense and
    ''' ReadIsActivated accept, since both cast to QLicenseManager.
    ''' </summary>
    Friend Shared Function ReadLicenseInstance() As Object
        Return QLicenseManager.GetInstance
    End Function
    Friend Shared Sub InitializeLicense(ByVal item As Object)
        DirectCast(item, QLicenseManager).Initialize()
    End Sub
    Friend Shared Function ReadIsActivated(ByVal item As Object) As Boolean
        Return DirectCast(item, QLicenseManager).IsActivated
    End Function
    ''' <summary>
    ''' Application.Exit closes the forms and ends the message loops but returns to the caller, so
    ''' code after the call still runs.
    ''' </summary>
    Friend Shared Sub ExitApplication()
        Application.Exit()
    End Sub
    Friend Shared Function ShowMessage(ByVal item As Object) As DialogResult
        Return MessageBox.Show(DirectCast(item, String))
    End Function
    ''' <summary>
    ''' Gives the assembly that contains this code. Its location, passed through
    ''' ReadAssemblyLocation and ReadFileVersionInfo, yields the version parts read below.
    ''' </summary>
    Friend Shared Function ReadExecutingAssembly() As Object
        Return Assembly.GetExecutingAssembly()
    End Function
    Friend Shared Function ReadAssemblyLocation(ByVal item As Object) As Object
        Return DirectCast(item, Assembly).Location
    End Function
    ''' <summary>
    ''' Throws FileNotFoundException when the path does not exist. The path must be a String, as
    ''' ReadAssemblyLocation returns.
    ''' </summary>
    Friend Shared Function ReadFileVersionInfo(ByVal item As Object) As Object
        Return FileVersionInfo.GetVersionInfo(DirectCast(item, String))
    End Function
    ''' <summary>
    ''' Loads an assembly from a path. The result can go to ReadCustomAttributes or
    ''' ReadAssemblyLocation.
    ''' </summary>
    Friend Shared Function LoadAssemblyFrom(ByVal item As Object) As Object
        Return Assembly.LoadFrom(DirectCast(item, String))
    End Function
    ''' <summary>
    ''' Called with GetType(AssemblyInformationalVersionAttribute), the array's elements can go to
    ''' ReadInformationalVersion. The array is empty when the assembly carries no such attribute, so
    ''' its length must be checked before indexing.
    ''' </summary>
    Friend Shared Function ReadCustomAttributes(ByVal item As Object, ByVal attributeType As Type, ByVal inherit As Boolean) As Object
        Return DirectCast(item, Assembly).GetCustomAttributes(attributeType, inherit)
    End Function
    Friend Shared Function ReadInformationalVersion(ByVal item As Object) As Object
        Return DirectCast(item, AssemblyInformationalVersionAttribute).InformationalVersion
    End Function
    Friend Shared Function ReadFileMajorPart(ByVal item As Object) As Integer
        Return DirectCast(item, FileVersionInfo).FileMajorPart
    End Function
    Friend Shared Function ReadFileMinorPart(ByVal item As Object) As Integer
        Return DirectCast(item, FileVersionInfo).FileMinorPart
    End Function
    Friend Shared Function ReadFileBuildPart(ByVal item As Object) As Integer
        Return DirectCast(item, FileVersionInfo).FileBuildPart
    End Function
    Friend Shared Function ReadFilePrivatePart(ByVal item As Object) As Integer
        Return DirectCast(item, FileVersionInfo).FilePrivatePart
    End Function
    ''' <summary>
    ''' ButtonBase covers Button, CheckBox and RadioButton, so the caption of any of them can be
    ''' read.
    ''' </summary>
    Friend Shared Function ReadButtonText(ByVal item As Object) As Object
        Return DirectCast(item, ButtonBase).Text
    End Function
    Friend Shared Sub CloseForm(ByVal item As Object)
        DirectCast(item, Form).Close()
    End Sub
    ''' <summary>
    ''' File.Delete does nothing when the file is missing. It throws when the directory is missing,
    ''' the path is invalid or the file is in use.
    ''' </summary>
    Friend Shared Sub DeleteFile(ByVal item As Object)
        File.Delete(DirectCast(item, String))
    End Sub
    ''' <summary>
    ''' These readers return the form's control fields as Object and need a MigratorForm1 instance,
    ''' not just any Form.
    ''' </summary>
    Friend Shared Function ReadCustomEntitiesCheckbox(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).chkCustomEntities
    End Function
    Friend Shared Function ReadCustomEntityQueryButton(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).cmdCustomEntityQuery
    End Function
    Friend Shared Function ReadTestUpdateAfterEveryFieldCheckbox(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).chkTestUpdateAfterEveryField
    End Function
    Friend Shared Function ReadTeamsCheckbox(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).chkTeams
    End Function
    Friend Shared Function ReadLimitedAccessCheckbox(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).chkLimitedAccess
    End Function
    Friend Shared Function ReadSelectGroupsButton(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).cmdSelectGroups
    End Function
    Friend Shared Function ReadDeleteAfterTransferringCheckbox(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).chkDeleteAfterTransferring
    End Function
    Friend Shared Function ReadDisableContactDedupeCheckbox(ByVal item As Object) As Object
        Return DirectCast(item, MigratorForm1).chkDisableContactDedupe
    End Function
    ''' <summary>
    ''' Reads the query box of a frmQuery. ReadTextBoxText then gives its text.
    ''' </summary>
    Friend Shared Function ReadQueryTextBox(ByVal item As Object) As Object
        Return DirectCast(item, frmQuery).txtQuery
    End Function
    Friend Shared Function ReadTextBoxText(ByVal item As Object) As Object
        Return DirectCast(item, TextBox).Text
    End Function
    ''' <summary>
    ''' Works for any IDisposable, unlike eevAnpHafxLRSNbae0i and DisposeForm, which need specific
    ''' types.
    ''' </summary>
    Friend Shared Sub DisposeResource(ByVal item As Object)
        DirectCast(item, IDisposable).Dispose()
    End Sub
    ''' <summary>
    ''' Forwards the flag to the form's Dispose(Boolean). True also releases managed components,
    ''' False only unmanaged resources.
    ''' </summary>
    Friend Shared Sub DisposeForm(ByVal item As Object, ByVal disposing As Boolean)
        DirectCast(item, MigratorForm1).Dispose(disposing)
    End Sub
    ''' <summary>
    ''' These setters only replace the form's field reference. The control is not added to Controls
    ''' here, and the control previously held is neither removed nor disposed.
    ''' </summary>
    Friend Shared Sub SetSourceDatabaseLabel(ByVal item As Object, ByVal value As Object)
        DirectCast(item, MigratorForm1).lblSourceDatabase = DirectCast(value, Label)
    End Sub
    Friend Shared Sub SetSourcePathTextBox(ByVal item As Object, ByVal value As Object)
        DirectCast(item, MigratorForm1).txtSourcePath = DirectCast(value, TextBox)
    End Sub
    Friend Shared Sub SetBrowseSourceButton(ByVal item As Object, ByVal value As Object)
        DirectCast(item, MigratorForm1).cmdBrowseSource = DirectCast(value, Button)
    End Sub
    Friend Shared Sub SetBrowseDestinationButton(ByVal item As Object, ByVal value As Object)
        DirectCast(item, MigratorForm1).cmdBrowseDestination = DirectCast(value, Button)
    End Sub
    Friend Shared Sub SetDestinationPathTextBox(ByVal item As Object, ByVal value As Object)
        DirectCast(item, MigratorForm1).txtDestinationPath = DirectCast(value, TextBox)
    End Sub

End Class
