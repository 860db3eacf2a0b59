' Copies data from one Act.Framework database into another through a Windows Forms window. Main
' opens the window only after the licence calls report activation. Load restores the two saved
' database paths and links each option check box to the button it enables. Migrate logs on to both
' databases and runs the copy steps in a fixed order; each step adds ValueProvider entries to the
' shared log and records failures in the error and failed-item lists, which LogText then writes to
' a text file. The many shared one-line helpers each cast an Object argument to a framework type
' and read, write or call one of its members.
Partial Public Class MigratorForm1
	Inherits Form

	''' <summary>
	''' Every helper in this run takes Object and applies DirectCast. An argument of another type
	''' throws InvalidCastException, and a Nothing argument passes the cast but then fails at the
	''' member access with NullReferenceException. Counts, flags, Guids and enums come back typed;
	''' everything else comes back as Object for the caller to convert.
	''' </summary>
	Friend Shared Function GetCollectionBaseCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, CollectionBase).Count
	End Function

	Friend Shared Function GetPickListItemAt(ByVal instance As Object, ByVal index As Integer) As Object
		' Reads the collection's default indexer. Every caller loops from 0 to the count minus 1,
		' so the index is zero-based there.
		Return DirectCast(instance, Act.Framework.PickLists.PickListItemCollection)(index)
	End Function

	Friend Shared Function GetPickListItemValue(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.PickLists.PickListItem).Value
	End Function

	Friend Shared Function GetPickListItemDescription(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.PickLists.PickListItem).Description
	End Function

	''' <summary>
	''' Returns the result of the collection's Add. CopyPickLists logs it as the item's position in
	''' the destination list.
	''' </summary>
	Friend Shared Function AddPickListItem(ByVal instance As Object, ByVal item As Object) As Object
		Return DirectCast(instance, Act.Framework.PickLists.PickListItemCollection).Add(DirectCast(item, Act.Framework.PickLists.PickListItem))
	End Function

	Friend Shared Function GetHistoryTypeCount(ByVal instance As Object) As Integer
		' Counts the list that source.Histories.HistoryTypes returns. CopyHistoryTypes indexes
		' that same list within these bounds.
		Return DirectCast(instance, List(Of Act.Framework.Histories.HistoryType)).Count
	End Function

	Friend Shared Function GetHistoryTypeName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Histories.HistoryType).Name
	End Function

	Friend Shared Function GetHistoryTypeClearType(ByVal instance As Object) As Act.Framework.Histories.HistoryClearType
		Return DirectCast(instance, Act.Framework.Histories.HistoryType).ClearType
	End Function

	Friend Shared Function GetHistoryTypeDescription(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Histories.HistoryType).Description
	End Function

	Friend Shared Function IsHistoryTypeDefault(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.Histories.HistoryType).IsDefault
	End Function

	Friend Shared Function GetActivityTypeDescription(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.ActivityType).Description
	End Function

	Friend Shared Function GetActivityTypeImage(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.ActivityType).Image
	End Function

	Friend Shared Function IsActivityTypeActive(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.Activities.ActivityType).IsActive
	End Function

	''' <summary>
	''' Builds the array form that AddCustomHistoryTypes takes, with the same items in list order.
	''' </summary>
	Friend Shared Function ToBareCustomHistoryTypeArray(ByVal instance As Object) As Object
		Return DirectCast(instance, List(Of Act.Framework.Activities.BareCustomHistoryType)).ToArray()
	End Function

	Friend Shared Sub SetActivityTypeImage(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.Activities.ActivityType).Image = DirectCast(value, Image)
	End Sub

	Friend Shared Function GetActivityTypeId(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.Activities.ActivityType).ActivityTypeId
	End Function

	Friend Shared Sub SetBareCustomHistoryTypeIsDefault(ByVal instance As Object, ByVal value As Boolean)
		DirectCast(instance, Act.Framework.Activities.BareCustomHistoryType).IsDefault = value
	End Sub

	Friend Shared Function GetBareCustomHistoryTypeName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.BareCustomHistoryType).Name
	End Function

	Friend Shared Function GetBareCustomHistoryTypeDescription(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.BareCustomHistoryType).Description
	End Function

	Friend Shared Function IsBareCustomHistoryTypeDefault(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.Activities.BareCustomHistoryType).IsDefault
	End Function

	Friend Shared Function GetHistoryListItem(ByVal instance As Object, ByVal index As Integer) As Object
		Return DirectCast(instance, Act.Framework.Histories.HistoryList)(index)
	End Function

	Friend Shared Function GetHistoryId(ByVal instance As Object) As Guid
		Return DirectCast(instance, Act.Framework.Histories.History).ID
	End Function

	Friend Shared Function GetHistories(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActFramework).Histories
	End Function

	''' <summary>
	''' Forwards all five arguments to HistoryManager.GetHistories unchanged. CopyHistories passes
	''' empty sort and filter arrays, no company and AggregationType.None, which fetches the whole
	''' history list.
	''' </summary>
	Friend Shared Function QueryHistories(ByVal instance As Object, ByVal sortCriteria As Object, ByVal company As Object, ByVal aggregation As Act.Framework.ComponentModel.AggregationType, ByVal filterCriteria As Object, ByVal flag As Boolean) As Object
		Return DirectCast(instance, Act.Framework.Histories.HistoryManager).GetHistories(DirectCast(sortCriteria, Act.Framework.Histories.HistorySortCriteria()), DirectCast(company, Act.Framework.Companies.Company), aggregation, DirectCast(filterCriteria, Act.Framework.IFilterCriteria()), flag)
	End Function

	''' <summary>
	''' Disposes the lists fetched in CopyHistories through their MarshalByValueComponent base, so
	''' any object that does not derive from it fails the cast here.
	''' </summary>
	Friend Shared Sub ReleaseComponent(ByVal instance As Object)
		DirectCast(instance, System.ComponentModel.MarshalByValueComponent).Dispose()
	End Sub

	Friend Shared Function GetStringListCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, List(Of String)).Count
	End Function

	Friend Shared Function GetStringText(ByVal instance As Object) As Object
		' Calling ToString on a String returns that same string, so this call only checks that the
		' list element is a String.
		Return DirectCast(instance, String).ToString()
	End Function

	Friend Shared Function GetHistoryCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, List(Of Act.Framework.Histories.History)).Count
	End Function

	Friend Shared Function GetHistoryRegarding(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Histories.History).Regarding
	End Function

	Friend Shared Function GetActivities(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActFramework).Activities
	End Function

	''' <summary>
	''' CopyActivities passes Date.MinValue and Date.MaxValue with no filters, a range that covers
	''' every date a DateTime can hold.
	''' </summary>
	Friend Shared Function QueryActivityList(ByVal instance As Object, ByVal sortCriteria As Object, ByVal filterCriteria As Object, ByVal startDate As DateTime, ByVal endDate As DateTime) As Object
		Return DirectCast(instance, Act.Framework.Activities.ActivityManager).GetActivityList(DirectCast(sortCriteria, Act.Framework.Activities.ActivitySortCriteria), DirectCast(filterCriteria, Act.Framework.Activities.IActivityFilterCriteria()), startDate, endDate)
	End Function

	''' <summary>
	''' Takes an array of activity IDs. CopyActivities passes a single ID and reads the first
	''' instance that comes back.
	''' </summary>
	Friend Shared Function QueryActivityInstances(ByVal instance As Object, ByVal activityIds As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.ActivityManager).GetActivityInstancesByActivityId(DirectCast(activityIds, Guid()))
	End Function

	''' <summary>
	''' File.WriteAllText creates the file or overwrites it, so each migration's log replaces any
	''' older file at the same path.
	''' </summary>
	Friend Shared Sub WriteTextFile(ByVal path As Object, ByVal contents As Object)
		System.IO.File.WriteAllText(DirectCast(path, String), DirectCast(contents, String))
	End Sub

	''' <summary>
	''' Process.Start returns Nothing when it starts no new process. Migrate handles that result the
	''' same way as a thrown failure and shows the log path instead.
	''' </summary>
	Friend Shared Function StartProcess(ByVal fileName As Object, ByVal arguments As Object) As Object
		Return Process.Start(DirectCast(fileName, String), DirectCast(arguments, String))
	End Function

	Friend Shared Function GetActivityListCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.Activities.ActivityList).Count
	End Function

	Friend Shared Function GetActivityListItem(ByVal instance As Object, ByVal index As Integer) As Object
		Return DirectCast(instance, Act.Framework.Activities.ActivityList)(index)
	End Function

	Friend Shared Function IsActivityCleared(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.Activities.Activity).IsCleared
	End Function

	Friend Shared Function GetActivityClearedDates(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.Activity).ClearedDates
	End Function

	Friend Shared Function GetActivityId(ByVal instance As Object) As Guid
		Return DirectCast(instance, Act.Framework.Activities.Activity).ActivityId
	End Function

	Friend Shared Function GetActivityCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, List(Of Act.Framework.Activities.Activity)).Count
	End Function

	Friend Shared Function GetActivityRegarding(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.Activities.Activity).Regarding
	End Function

	''' <summary>
	''' DataRow.Delete removes a newly added row at once and marks any other row Deleted until
	''' AcceptChanges runs. CopyCustomEntities calls AcceptChanges on the source records afterwards.
	''' </summary>
	Friend Shared Sub DeleteDataRow(ByVal instance As Object)
		DirectCast(instance, DataRow).Delete()
	End Sub

	Friend Shared Function GetActivitySeriesCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesList).Count
	End Function

	Friend Shared Function GetActivitySeriesAt(ByVal instance As Object, ByVal index As Integer) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesList)(index)
	End Function

	Friend Shared Function GetActivitySeriesName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).Name
	End Function

	Friend Shared Sub SetActivitySeriesName(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).Name = DirectCast(value, String)
	End Sub

	Friend Shared Function IsActivitySeriesPrivate(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).IsPrivate
	End Function

	Friend Shared Sub SetActivitySeriesPrivate(ByVal instance As Object, ByVal value As Boolean)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).IsPrivate = value
	End Sub

	Friend Shared Function GetActivitySeriesDescription(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).Description
	End Function

	Friend Shared Sub SetActivitySeriesDescription(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).Description = DirectCast(value, String)
	End Sub

	Friend Shared Function GetActivitySeriesManagerName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).ManagerName
	End Function

	Friend Shared Sub SetActivitySeriesManagerName(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).ManagerName = DirectCast(value, String)
	End Sub

	Friend Shared Function GetActivitySeriesItems(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).Items
	End Function

	Friend Shared Function GetActivitySeriesItemCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItemList).Count
	End Function

	Friend Shared Function GetActivitySeriesItemAt(ByVal instance As Object, ByVal index As Integer) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItemList)(index)
	End Function

	Friend Shared Function GetActivitySeriesItemAnchorOffset(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).AnchorOffset
	End Function

	Friend Shared Function GetActivitySeriesItemAnchorOffsetPeriod(ByVal instance As Object) As Act.Framework.ActivitySeries.AnchorOffsetPeriod
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).AnchorOffsetPeriod
	End Function

	Friend Shared Function GetActivitySeriesItemRegarding(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Regarding
	End Function

	Friend Shared Function GetActivitySeriesKey(ByVal instance As Object) As Guid
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeries).Key
	End Function

	Friend Shared Function GetActivitySeriesItemContacts(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).ActivityContacts
	End Function

	Friend Shared Sub SetActivitySeriesItemContacts(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).ActivityContacts = DirectCast(value, Act.Framework.Activities.ActivityContactCollection)
	End Sub

	Friend Shared Sub SetActivitySeriesItemAnchorOffset(ByVal instance As Object, ByVal value As Integer)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).AnchorOffset = value
	End Sub

	Friend Shared Sub SetActivitySeriesItemAnchorOffsetPeriod(ByVal instance As Object, ByVal value As Act.Framework.ActivitySeries.AnchorOffsetPeriod)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).AnchorOffsetPeriod = value
	End Sub

	Friend Shared Function GetActivitySeriesItemBannerColor(ByVal instance As Object) As Color
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).BannerColor
	End Function

	Friend Shared Sub SetActivitySeriesItemBannerColor(ByVal instance As Object, ByVal value As Color)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).BannerColor = value
	End Sub

	Friend Shared Function GetActivitySeriesItemDuration(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Duration
	End Function

	Friend Shared Sub SetActivitySeriesItemDuration(ByVal instance As Object, ByVal value As Integer)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Duration = value
	End Sub

	Friend Shared Function IsActivitySeriesItemAlarmed(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).IsAlarmed
	End Function

	Friend Shared Sub SetActivitySeriesItemAlarmed(ByVal instance As Object, ByVal value As Boolean)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).IsAlarmed = value
	End Sub

	Friend Shared Function IsActivitySeriesItemNoWeekends(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).IsNoWeekends
	End Function

	Friend Shared Sub SetActivitySeriesItemNoWeekends(ByVal instance As Object, ByVal value As Boolean)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).IsNoWeekends = value
	End Sub

	Friend Shared Function IsActivitySeriesItemTimeless(ByVal instance As Object) As Boolean
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).IsTimeless
	End Function

	Friend Shared Sub SetActivitySeriesItemTimeless(ByVal instance As Object, ByVal value As Boolean)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).IsTimeless = value
	End Sub

	Friend Shared Function GetActivitySeriesItemLeadMinutes(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).LeadMinutes
	End Function

	Friend Shared Sub SetActivitySeriesItemLeadMinutes(ByVal instance As Object, ByVal value As Integer)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).LeadMinutes = value
	End Sub

	Friend Shared Function GetActivitySeriesItemOrganizer(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Organizer
	End Function

	Friend Shared Function GetCalendarDelegateGrantorName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.CalendarDelegates.CalendarDelegateGrantor).Name
	End Function

	''' <summary>
	''' The value should be a grantor of the destination database; CopyActivitySeries finds it there
	''' by name.
	''' </summary>
	Friend Shared Sub SetActivitySeriesItemOrganizer(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Organizer = DirectCast(value, Act.Framework.CalendarDelegates.CalendarDelegateGrantor)
	End Sub

	Friend Shared Function GetActivitySeriesItemPriority(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Priority
	End Function

	Friend Shared Sub SetActivitySeriesItemPriority(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Priority = DirectCast(value, Act.Framework.Activities.ActivityPriority)
	End Sub

	Friend Shared Sub SetActivitySeriesItemRegarding(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Regarding = DirectCast(value, String)
	End Sub

	Friend Shared Function GetActivitySeriesItemType(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Type
	End Function

	Friend Shared Sub SetActivitySeriesItemType(ByVal instance As Object, ByVal value As Object)
		DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Type = DirectCast(value, Act.Framework.Activities.ActivityType)
	End Sub

	Friend Shared Function GetActivitySeriesItemKey(ByVal instance As Object) As Guid
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItem).Key
	End Function

	''' <summary>
	''' Returns the position that ActivitySeriesItemList.Add reports. CopyActivitySeries logs it
	''' after the series name as the item number.
	''' </summary>
	Friend Shared Function AddActivitySeriesItem(ByVal instance As Object, ByVal item As Object) As Integer
		Return DirectCast(instance, Act.Framework.ActivitySeries.ActivitySeriesItemList).Add(DirectCast(item, Act.Framework.ActivitySeries.ActivitySeriesItem))
	End Function

	Friend Shared Function GetCustomEntityDescriptorName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.CustomEntities.CustomEntityDescriptor).Name
	End Function

	Friend Shared Function GetCustomEntityDescriptorCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, List(Of Act.Framework.CustomEntities.CustomEntityDescriptor)).Count
	End Function

	''' <summary>
	''' Counts the descriptors returned by MutableEntityManager.GetFieldDescriptors through their
	''' ReadOnlyCollectionBase base.
	''' </summary>
	Friend Shared Function GetReadOnlyCollectionCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, ReadOnlyCollectionBase).Count
	End Function

	Friend Shared Function GetFieldDescriptorAt(ByVal instance As Object, ByVal index As Integer) As Object
		Return DirectCast(instance, Act.Framework.Database.FieldDescriptorCollection)(index)
	End Function

	Friend Shared Function GetFieldDescriptorId(ByVal instance As Object) As Guid
		Return DirectCast(instance, Act.Framework.Database.FieldDescriptor).Id
	End Function

	Friend Shared Function GetFieldDescriptorDataType(ByVal instance As Object) As Act.Framework.Database.FieldDataType
		Return DirectCast(instance, Act.Framework.Database.FieldDescriptor).FieldDataType
	End Function

	''' <summary>
	''' CopyCustomEntities treats a non-empty calculation definition as the sign of a calculated
	''' field and skips that field.
	''' </summary>
	Friend Shared Function GetColumnCalcDefinition(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.MetaData.Column).CalcDefinition
	End Function

	Friend Shared Function GetColumnCalcDisplay(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.MetaData.Column).CalcDisplay
	End Function

	Friend Shared Function GetColumnDataType(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.MetaData.Column).DataType
	End Function

	Friend Shared Function GetDataTypeEnum(ByVal instance As Object) As Act.Framework.MetaData.DataTypeEnum
		Return DirectCast(instance, Act.Framework.MetaData.DataType).DataTypeEnum
	End Function

	''' <summary>
	''' Passes its three arguments on unchanged. Migrate calls it with the "Paths" section and each
	''' chosen path before logging on.
	''' </summary>
	Friend Shared Sub ApplyGeneralSetting(ByVal section As Object, ByVal key As Object, ByVal value As Object)
		General.WckUZ8LqPt(section, key, value)
	End Sub

	Friend Shared Function GetCustomEntityDisplayName(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.CustomEntities.CustomEntityDescriptor).DisplayName
	End Function

	Friend Shared Function GetCustomEntityParent(ByVal instance As Object) As Act.Framework.CustomEntities.ParentEntity
		Return DirectCast(instance, Act.Framework.CustomEntities.CustomEntityDescriptor).ParentEntity
	End Function

	Friend Shared Function GetCustomEntityDescription(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.CustomEntities.CustomEntityDescriptor).Description
	End Function

	Friend Shared Function GetMutableEntityFieldDescriptors(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.MutableEntities.MutableEntityManager).GetFieldDescriptors()
	End Function

	Friend Shared Function GetManagedCustomSubEntity(ByVal instance As Object) As Object
		Return DirectCast(instance, Act.Framework.CustomEntities.CustomEntityManager(Of Act.Framework.CustomEntities.CustomSubEntity)).ManagedEntity
	End Function

	''' <summary>
	''' Reads a cell by column ordinal. CopyCustomEntities first looks up that ordinal by field name
	''' in the record's own table.
	''' </summary>
	Friend Shared Function GetDataRowItem(ByVal instance As Object, ByVal index As Integer) As Object
		Return DirectCast(instance, DataRow)(index)
	End Function

	Friend Shared Function GetCustomSubEntityListCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, Act.Shared.Collections.DataList(Of Act.Framework.CustomEntities.CustomSubEntity)).Count
	End Function

	Friend Shared Function GetDBFieldDescriptorCount(ByVal instance As Object) As Integer
		Return DirectCast(instance, List(Of Act.Framework.ComponentModel.DBFieldDescriptor)).Count
	End Function

	''' <summary>
	''' Each pair is a check box and the control it enables. Load builds the array and
	''' EnablePairedControls reads it.
	''' </summary>
	Private pairs As ControlPair()
	''' <summary>
	''' Filter text passed to GetSubEntities when custom entity records are read. It changes only
	''' when the query dialog closes with OK.
	''' </summary>
	Friend CustomEntityQuery As String = ""

	''' <summary>
	''' The start: the licence check stays in force, and only an activated licence opens the window.
	''' </summary>
	<STAThread>
	Public Shared Sub Main()
		' Registered before the licence calls, so an exception raised during the licence check is
		' still shown to the user.
		AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
		Dim license = ReadLicenseInstance()
		InitializeLicense(license)
		' When the licence is not activated, the message is shown and no form is ever created, so
		' Application.Run is never reached.
		If Not ReadIsActivated(license) Then
			ShowMessage("Migrator4Act is not activated.")
			ExitApplication()
			Return
		End If
		' EnableVisualStyles takes effect only for controls created after it runs, so it comes
		' before the form is constructed.
		Application.EnableVisualStyles()
		Dim form As New MigratorForm1()
		Application.Run(form)
		' Application.Run blocks until the form closes; the form is released after that.
		DisposeForm(form, True)
	End Sub

	Private Shared Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
		' Shows the text of the exception object. When ReadIsTerminating reports true, a line
		' saying the program ends is appended after a line break.
		ShowMessage(e.ExceptionObject.ToString() & If(ReadIsTerminating(e), vbCrLf & "Migrator4Act ends now.", ""))
	End Sub

	Private Sub MigratorForm1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Dim location = ReadAssemblyLocation(ReadExecutingAssembly())
		Dim version = ReadFileVersionInfo(location)
		' Reads the informational version of the Act.Framework.dll that sits in the same folder as
		' the running assembly. When the attribute is missing, the title shows "unknown".
		Dim attributes As Object() = ReadCustomAttributes(LoadAssemblyFrom(Path.Combine(Path.GetDirectoryName(location), "Act.Framework.dll")), GetType(Reflection.AssemblyInformationalVersionAttribute), False)
		' Example: file version parts a, b, c and d with informational version v give the title
		' "Migrator4Act a.b.c.d - Act.Framework v".
		Text = String.Format("Migrator4Act {0}.{1}.{2}.{3} - Act.Framework {4}", ReadFileMajorPart(version), ReadFileMinorPart(version),
			ReadFileBuildPart(version), ReadFilePrivatePart(version), If(attributes.Length > 0, ReadInformationalVersion(attributes(0)), "unknown"))
		' GetSetting returns the empty default when nothing is stored. The box then stays blank,
		' and Migrate refuses to run until a path is chosen.
		txtSourcePath.Text = GetSetting("Migrator4Act", "Paths", "Source", "")
		txtDestinationPath.Text = GetSetting("Migrator4Act", "Paths", "Destination", "")
		pairs = {New ControlPair With {.FirstControl = ReadCustomEntitiesCheckbox(Me), .SecondControl = ReadCustomEntityQueryButton(Me)},
			New ControlPair With {.FirstControl = ReadLimitedAccessCheckbox(Me), .SecondControl = ReadSelectGroupsButton(Me)}}
		' Only the check box events are wired here. The direct call after the loop sets each
		' button once to match the initial check states.
		For Each pair In pairs
			AddHandler DirectCast(pair.FirstControl, CheckBox).CheckedChanged, AddressOf EnablePairedControls
		Next
		EnablePairedControls(Me, EventArgs.Empty)
	End Sub

	''' <summary>
	''' Each pair's button is enabled only while its check box is checked.
	''' </summary>
	Private Sub EnablePairedControls(ByVal sender As Object, ByVal e As EventArgs)
		' Ignores sender and e, so the same method works as an event handler and as a direct call
		' from Load.
		For Each pair In pairs
			pair.SecondControl.Enabled = DirectCast(pair.FirstControl, CheckBox).Checked
		Next
	End Sub

	Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowseSource.Click, cmdBrowseDestination.Click
		' One handler serves both browse buttons; the sender decides which text box receives the
		' chosen path.
		Dim box = If(sender Is cmdBrowseSource, txtSourcePath, txtDestinationPath)
		' CheckFileExists is off, so a file that does not exist yet can be chosen. The current
		' text seeds the dialog and is replaced only on OK, and Using disposes the dialog
		' afterwards.
		Using dialog As New OpenFileDialog With {.FileName = box.Text, .CheckFileExists = False}
			If dialog.ShowDialog(Me) = DialogResult.OK Then box.Text = dialog.FileName
		End Using
	End Sub

	Private Sub cmdCustomEntityQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCustomEntityQuery.Click
		Dim dialog As New frmQuery()
		dialog.txtQuery.Text = CustomEntityQuery
		' Only OK stores the dialog's text; Cancel keeps the previous query.
		If dialog.ShowDialog(Me) = DialogResult.OK Then CustomEntityQuery = CStr(ReadTextBoxText(ReadQueryTextBox(dialog)))
		DisposeResource(dialog)
	End Sub

	Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
		CloseForm(Me)
	End Sub

	''' <summary>
	''' A fixed file name in the user's temp folder, shared by every run. Migrate deletes it and
	''' writes a new one each time.
	''' </summary>
	Friend Shared ReadOnly LogPath As String = Path.Combine(Path.GetTempPath(), "Migrator4Act.log")
	''' <summary>
	''' These four lists are recreated at the start of each Migrate and filled by the copy steps.
	''' LogText reads all four, so it only works after Migrate has set them.
	''' </summary>
	Private log As List(Of ValueProvider)
	Private errors As List(Of String)
	Private failedActivities As List(Of Activity)
	Private failedHistories As List(Of History)

	Private Sub cmdMigrate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdMigrate.Click
		' Nothing means the migration ran; any string is the reason it was refused and is shown as
		' a message.
		Dim refusal = Migrate()
		If refusal IsNot Nothing Then ShowMessage(refusal)
	End Sub

	''' <summary>
	''' Copies the source database into the destination and writes the log. Returns why it was
	''' refused, or Nothing once it has run.
	''' </summary>
	Friend Function Migrate() As String
		' Checks only for empty text. A path that cannot be opened fails in LogOn below, before
		' any step runs.
		If txtSourcePath.Text = "" OrElse txtDestinationPath.Text = "" Then Return "Choose a source and a destination database first."
		' Captured before any work starts, so the reported time covers log-on, every step and
		' log-off.
		Dim started = Date.Now
		' The old log is removed first; the new one is written only after every step has finished.
		DeleteFile(LogPath)
		ApplyGeneralSetting("Paths", "Source", txtSourcePath.Text)
		ApplyGeneralSetting("Paths", "Destination", txtDestinationPath.Text)
		' Fresh lists on every run, so a second click does not carry over entries or failures from
		' the first.
		log = New List(Of ValueProvider)()
		errors = New List(Of String)()
		failedActivities = New List(Of Activity)()
		failedHistories = New List(Of History)()
		Dim source As New ActFramework()
		Dim destination As New ActFramework()
		source.LogOn(txtSourcePath.Text)
		destination.LogOn(txtDestinationPath.Text)
		' The steps run in this array order against the same two logged-on frameworks.
		' CopyCustomEntities returns at once unless its check box is checked.
		Dim steps As Action(Of ActFramework, ActFramework)() = {AddressOf CopyPickLists, AddressOf CopyHistoryTypes, AddressOf CopyActivityTypeImages,
			AddressOf CopyActivitySeries, AddressOf CopyActivities, AddressOf CopyHistories, AddressOf CopyCustomEntities}
		For Each copyStep In steps
			' A step that throws adds only its message to errors, and the next step still runs.
			' Failures of single items inside CopyActivities and CopyHistories are caught there
			' and never reach this handler.
			Try
				copyStep(source, destination)
			Catch ex As Exception
				errors.Add(ex.Message)
			End Try
		Next
		' Both frameworks are logged off even after failed steps, because the loop above never
		' lets a step's exception escape.
		For Each framework In {source, destination}
			LogOffFramework(framework)
			eevAnpHafxLRSNbae0i(framework)
		Next
		' Passes the elapsed TimeSpan to LogText. For example, a run of one minute and 23.5
		' seconds gives TotalSeconds 83.5 on the last line.
		WriteTextFile(LogPath, LogText(Date.Now - started))
		Dim viewer As Object = Nothing
		' Opening the log with its associated program may fail or return Nothing. Either way
		' lblLog then shows the file's path.
		Try
			viewer = StartProcess(LogPath, "")
		Catch ex As Exception
		End Try
		If viewer Is Nothing Then lblLog.Text = "The log is in " & LogPath
		Return Nothing
	End Function

	Private Function LogText(ByVal elapsed As TimeSpan) As String
		Dim text As New System.Text.StringBuilder()
		' Collects the text of each checked option box in this order. Two checked boxes A and B
		' give "Options: A, B"; with none checked the line reads "Options: " alone.
		Dim options = From box In {ReadCustomEntitiesCheckbox(Me), ReadTestUpdateAfterEveryFieldCheckbox(Me), ReadTeamsCheckbox(Me),
			ReadLimitedAccessCheckbox(Me), ReadDeleteAfterTransferringCheckbox(Me), ReadDisableContactDedupeCheckbox(Me)}
			Where DirectCast(box, CheckBox).Checked Select ReadButtonText(box)
		text.AppendLine("Options: " & String.Join(", ", options))
		' Each entry becomes one tab-separated line of six columns: the timestamp, what happened,
		' then the four parts.
		For Each entry In log
			text.AppendLine(String.Join(vbTab, ReadWrappedTimestamp(entry), ReadWrappedValue(entry), ReadWrappedFirst(entry),
				ReadWrappedSecond(entry), ReadWrappedThird(entry), ReadWrappedFourth(entry)))
		Next
		' After the entries come failed activities and failed histories, listed by their Regarding
		' text, then each step error message.
		For i = 0 To GetActivityCount(failedActivities) - 1
			text.AppendLine("Failed activity: " & CStr(GetActivityRegarding(failedActivities(i))))
		Next
		For i = 0 To GetHistoryCount(failedHistories) - 1
			text.AppendLine("Failed history: " & CStr(GetHistoryRegarding(failedHistories(i))))
		Next
		For i = 0 To GetStringListCount(errors) - 1
			text.AppendLine("Error: " & CStr(GetStringText(errors(i))))
		Next
		text.AppendLine("Time taken: " & CStr(ConvertDoubleToText(elapsed.TotalSeconds)) & " s")
		Return text.ToString()
	End Function

	''' <summary>
	''' Adds the items that the destination's pick list of the same name lacks.
	''' </summary>
	Private Sub CopyPickLists(ByVal source As ActFramework, ByVal destination As ActFramework)
		' Pick lists are matched by exact name. A list the destination lacks is logged and
		' skipped, never created.
		For Each list In source.PickLists
			Dim target = destination.PickLists.Find(Function(l) l.Name = list.Name)
			If target Is Nothing Then
				log.Add(New ValueProvider("Missing in the destination", "Pick list", Nothing, Nothing, list.Name))
				Continue For
			End If
			' List.Contains compares values with Equals, so string values match only with the same
			' case.
			Dim values As New List(Of Object)()
			For i = 0 To GetCollectionBaseCount(target.Items) - 1
				values.Add(GetPickListItemValue(GetPickListItemAt(target.Items, i)))
			Next
			' The values list is not extended as items are added, so a value repeated in the
			' source list is added once per occurrence. Example: destination A, B and source B, C,
			' C adds C at two new positions.
			For i = 0 To GetCollectionBaseCount(list.Items) - 1
				Dim item = GetPickListItemAt(list.Items, i)
				If values.Contains(GetPickListItemValue(item)) Then Continue For
				Dim index = AddPickListItem(target.Items, New PickListItem(GetPickListItemValue(item), GetPickListItemDescription(item)))
				' Logs the source position i next to the destination position that Add returned.
				log.Add(New ValueProvider("Copied", "Pick list item", i, index, list.Name & ": " & CStr(GetPickListItemValue(item))))
			Next
		Next
	End Sub

	''' <summary>
	''' Hands the source's custom history types to the destination.
	''' </summary>
	Private Sub CopyHistoryTypes(ByVal source As ActFramework, ByVal destination As ActFramework)
		' Every history type in the source is carried over, default or not, with its name,
		' description and clear type.
		Dim types = source.Histories.HistoryTypes
		Dim bareTypes As New List(Of BareCustomHistoryType)()
		For i = 0 To GetHistoryTypeCount(types) - 1
			Dim bareType As New BareCustomHistoryType(GetHistoryTypeName(types(i)), GetHistoryTypeDescription(types(i)), GetHistoryTypeClearType(types(i)))
			' IsDefault is set after construction because the constructor here takes only name,
			' description and clear type.
			SetBareCustomHistoryTypeIsDefault(bareType, IsHistoryTypeDefault(types(i)))
			bareTypes.Add(bareType)
		Next
		' All types go in one call. If that call throws, none of them are logged, and the message
		' reaches errors through Migrate.
		destination.Histories.AddCustomHistoryTypes(ToBareCustomHistoryTypeArray(bareTypes))
		' Logging follows the call, so each line stands for a type the destination accepted;
		' default types are marked " (default)".
		For Each bareType In bareTypes
			log.Add(New ValueProvider("Copied", "History type", Nothing, Nothing, CStr(GetBareCustomHistoryTypeName(bareType)) & ": " &
				CStr(GetBareCustomHistoryTypeDescription(bareType)) & If(IsBareCustomHistoryTypeDefault(bareType), " (default)", "")))
		Next
	End Sub

	''' <summary>
	''' Gives the destination's activity types the images of the source's active types of
	''' the same name.
	''' </summary>
	Private Sub CopyActivityTypeImages(ByVal source As ActFramework, ByVal destination As ActFramework)
		For Each type As ActivityType In LookUpActivityTypes(source.Activities, True)
			' Inactive source types are skipped, whatever the lookup returned.
			If Not IsActivityTypeActive(type) Then Continue For
			' Types are matched by name. A type missing in the destination is logged with only the
			' source ID and is not created.
			Dim target = LookUpActivityType(destination.Activities, type.Name)
			If target Is Nothing Then
				log.Add(New ValueProvider("Missing in the destination", "Activity type", GetActivityTypeId(type), Nothing, type.Name))
				Continue For
			End If
			' Only the image changes on the destination type. The log pairs the source and
			' destination IDs with the source description.
			SetActivityTypeImage(target, GetActivityTypeImage(type))
			log.Add(New ValueProvider("Image copied", "Activity type", GetActivityTypeId(type), GetActivityTypeId(target), GetActivityTypeDescription(type)))
		Next
	End Sub

	''' <summary>
	''' Copies each activity series with its items; an item's organizer and type are the
	''' destination's own of the same name.
	''' </summary>
	Private Sub CopyActivitySeries(ByVal source As ActFramework, ByVal destination As ActFramework)
		' Each series is built fresh and added without any match on name, so a second migration
		' adds every series again.
		For s = 0 To GetActivitySeriesCount(source.ActivitySeries) - 1
			Dim series = GetActivitySeriesAt(source.ActivitySeries, s)
			Dim copy As New ActivitySeries.ActivitySeries()
			SetActivitySeriesName(copy, GetActivitySeriesName(series))
			SetActivitySeriesPrivate(copy, IsActivitySeriesPrivate(series))
			SetActivitySeriesDescription(copy, GetActivitySeriesDescription(series))
			SetActivitySeriesManagerName(copy, GetActivitySeriesManagerName(series))
			Dim items = GetActivitySeriesItems(series)
			For i = 0 To GetActivitySeriesItemCount(items) - 1
				Dim item = GetActivitySeriesItemAt(items, i)
				Dim itemCopy As New ActivitySeries.ActivitySeriesItem()
				SetActivitySeriesItemAnchorOffset(itemCopy, GetActivitySeriesItemAnchorOffset(item))
				SetActivitySeriesItemAnchorOffsetPeriod(itemCopy, GetActivitySeriesItemAnchorOffsetPeriod(item))
				SetActivitySeriesItemRegarding(itemCopy, GetActivitySeriesItemRegarding(item))
				SetActivitySeriesItemContacts(itemCopy, GetActivitySeriesItemContacts(item))
				SetActivitySeriesItemBannerColor(itemCopy, GetActivitySeriesItemBannerColor(item))
				SetActivitySeriesItemDuration(itemCopy, GetActivitySeriesItemDuration(item))
				SetActivitySeriesItemAlarmed(itemCopy, IsActivitySeriesItemAlarmed(item))
				SetActivitySeriesItemNoWeekends(itemCopy, IsActivitySeriesItemNoWeekends(item))
				SetActivitySeriesItemTimeless(itemCopy, IsActivitySeriesItemTimeless(item))
				SetActivitySeriesItemLeadMinutes(itemCopy, GetActivitySeriesItemLeadMinutes(item))
				SetActivitySeriesItemPriority(itemCopy, GetActivitySeriesItemPriority(item))
				' The organizer is matched by name among the destination's grantors. A source item
				' without an organizer leaves the copy's organizer unset.
				Dim organizer = GetActivitySeriesItemOrganizer(item)
				If organizer IsNot Nothing Then
					Dim organizerName = CStr(GetCalendarDelegateGrantorName(organizer))
					SetActivitySeriesItemOrganizer(itemCopy, destination.CalendarDelegates.Grantors.Find(Function(g) g.Name = organizerName))
				End If
				Dim type As ActivityType = GetActivitySeriesItemType(item)
				' The type is matched by name in the destination's activity types; a source item
				' without a type leaves the copy's type unset.
				If type IsNot Nothing Then SetActivitySeriesItemType(itemCopy, LookUpActivityType(destination.Activities, type.Name))
				' Items go into the copy before the copy is added, so the series reaches the
				' destination complete.
				Dim index = AddActivitySeriesItem(GetActivitySeriesItems(copy), itemCopy)
				' The log pairs the source item key with the copy's key and labels the line with
				' the series name and the returned position.
				log.Add(New ValueProvider("Copied", "Activity series item", GetActivitySeriesItemKey(item), GetActivitySeriesItemKey(itemCopy), CStr(GetActivitySeriesName(series)) & " #" & index))
			Next
			destination.ActivitySeries.Add(copy)
			log.Add(New ValueProvider("Copied", "Activity series", GetActivitySeriesKey(series), GetActivitySeriesKey(copy), GetActivitySeriesName(series)))
		Next
	End Sub

	''' <summary>
	''' Copies every activity onto a new template of the destination, then gives the copy
	''' the source's exceptions. With chkTestUpdateAfterEveryField checked, the template is updated
	''' after every field, so that a failure names its field. A failed activity is kept and logged.
	''' </summary>
	Private Sub CopyActivities(ByVal source As ActFramework, ByVal destination As ActFramework)
		' Read once before the loop, so every activity in this run uses the same commit mode.
		Dim everyField = chkTestUpdateAfterEveryField.Checked
		' Logs how many users the destination has; the creator lookup below searches among them.
		log.Add(New ValueProvider("Found", "Users in the destination", Nothing, Nothing, CountItems(ReadUsers(destination.Users))))
		' Empty filters with the widest date range fetch every activity in the source.
		Dim list = QueryActivityList(GetActivities(source), New ActivitySortCriteria(), New IActivityFilterCriteria() {}, Date.MinValue, Date.MaxValue)
		For a = 0 To GetActivityListCount(list) - 1
			Dim activity As Activity = GetActivityListItem(list, a)
			' A new template for each activity, so values from a failed activity never reach the
			' next one.
			Dim template As New ActivityTemplate(destination.Activities)
			' field sets one value and then, with everyField, commits the template. A failed
			' commit is rethrown as InvalidOperationException naming the field: a commit that
			' fails after Location gives "Field Location: " followed by the original message. An
			' exception thrown inside copyField itself is not wrapped.
			Dim field = Sub(name As String, copyField As Action)
							copyField()
							If Not everyField Then Return
							Try
								CommitUpdate(template)
							Catch ex As Exception
								Throw New InvalidOperationException("Field " & name & ": " & ex.Message, ex)
							End Try
						End Sub
			Try
				' With everyField, each line below is committed before the next runs, so the first
				' failing commit points at the field just set.
				field("Type", Sub() SetTemplateType(template, LookUpActivityType(destination.Activities, ReadActivityType(activity).Name)))
				field("Start time", Sub() template.StartTime = activity.StartTime)
				field("End time", Sub() SetActivityEndTime(template, activity.EndTime))
				field("Regarding", Sub() SetRegarding(template, GetActivityRegarding(activity)))
				field("Details", Sub() SetDetails(template, ReadDetails(activity)))
				field("Location", Sub() SetLocation(template, ReadLocation(activity)))
				field("Private", Sub() SetIsPrivate(template, ReadIsPrivate(activity)))
				field("Priority", Sub() SetPriority(template, ReadPriority(activity)))
				field("Banner colour", Sub() SetBannerColor(template, ReadBannerColor(activity)))
				field("All-day banner", Sub() SetUseAllDayBanner(template, ReadUseAllDayBanner(activity)))
				' The organizer is the destination grantor found by the source activity's
				' organizing user ID.
				field("Organizer", Sub() SetOrganizer(template, LookUpGrantorByAccessorId(ReadCalendarDelegates(destination), ReadOrganizeUserId(activity))))
				field("Recurrence", Sub() SetRecurSpec(template, ReadRecurSpec(activity)))
				field("Time zone", Sub() SetActivityTimeZone(template, ReadActivityTimeZone(activity)))
				field("Cleared", Sub() SetIsCleared(template, IsActivityCleared(activity)))
				field("Event", Sub() SetIsEvent(template, ReadIsEvent(activity)))
				field("Timeless", Sub() SetIsTimeless(template, ReadIsTimeless(activity)))
				' Creator and record manager are set only when the creating user ID exists among
				' the destination users. Otherwise the template keeps its defaults and no Creator
				' line is logged.
				field("Creator and record manager", Sub()
									 Dim creatorId = ReadCreateUserId(activity)
									 Dim creator = LookUpUser(destination.Users, creatorId)
									 If creator Is Nothing Then Return
									 ApplyCreateUserId(template, creatorId)
									 SetRecordManagerId(template, creatorId)
									 log.Add(New ValueProvider("Creator", "User", creatorId, ReadMyRecord(creator), ReadScheduledBy(activity)))
								 End Sub)
				field("Contacts", Sub() SetTemplateContacts(template, ReadActivityContacts(activity)))
				field("Companies", Sub() ApplyCompanies(template, ReadCompanies(activity)))
				field("Groups", Sub() ApplyGroups(template, ReadGroups(activity)))
				' The attachment is set only when the source activity has one.
				field("Attachment", Sub() If ReadHasAttachment(activity) Then SetAttachment(template, ReadAttachment(activity)))
				' This final commit always runs. Without everyField it is the only commit, so its
				' failure message names no field.
				CommitUpdate(template)
				' The saved activity is read back by the template's ID and its first instance is
				' taken, since the exceptions are applied to the stored activity.
				Dim copy = GetActivityListItem(QueryActivityInstances(destination.Activities, {ReadActivityId(template)}), 0)
				' Cleared, alarm-cleared, deleted and status-exception dates from the source all
				' go onto the copy.
				ApplyActivityExceptions(destination.Activities, copy, GetActivityClearedDates(activity), ReadAlarmClearedDates(activity), ReadDeletedDates(activity), ReadStatusExceptions(activity))
				log.Add(New ValueProvider("Copied", "Activity", GetActivityId(activity), GetActivityId(copy), ReadRegarding(template)))
				Dim contacts = ReadTemplateContacts(template)
				' One Attendee line per contact on the template, each carrying the contact key and
				' the activity's Regarding text.
				For c = 0 To CountActivityContacts(contacts) - 1
					log.Add(New ValueProvider("Attendee", "Contact", ReadContactKey(GetContactAt(contacts, c)), Nothing, ReadRegarding(template)))
				Next
			Catch ex As Exception
				' Any failure in this activity's block lands here. The activity joins
				' failedActivities and is logged with the message, and the loop moves on to the
				' next activity.
				failedActivities.Add(activity)
				log.Add(New ValueProvider("Failed: " & ex.Message, "Activity", GetActivityId(activity), Nothing, GetActivityRegarding(activity)))
			End Try
		Next
	End Sub

	''' <summary>
	''' Adds the source's histories whose ID the destination lacks.
	''' </summary>
	Private Sub CopyHistories(ByVal source As ActFramework, ByVal destination As ActFramework)
		' Both lists are fetched whole, with empty sort and filter arrays and no company.
		Dim sourceList As HistoryList = QueryHistories(GetHistories(source), New HistorySortCriteria() {}, Nothing, AggregationType.None, New IFilterCriteria() {}, True)
		Dim destinationList As HistoryList = QueryHistories(GetHistories(destination), New HistorySortCriteria() {}, Nothing, AggregationType.None, New IFilterCriteria() {}, True)
		' Destination IDs are kept in a HashSet for quick lookup. A source history whose ID is
		' already present is skipped, so rerunning adds no history twice.
		Dim known As New HashSet(Of Guid)()
		For i = 0 To destinationList.Count - 1
			known.Add(GetHistoryId(GetHistoryListItem(destinationList, i)))
		Next
		For i = 0 To sourceList.Count - 1
			Dim history As History = GetHistoryListItem(sourceList, i)
			If known.Contains(GetHistoryId(history)) Then Continue For
			Try
				' The new history takes the source's ID and Regarding text. The log therefore
				' shows the same ID as both source and destination key.
				destination.Histories.Items.Add(New History With {.ID = GetHistoryId(history), .Regarding = GetHistoryRegarding(history)})
				log.Add(New ValueProvider("Copied", "History", GetHistoryId(history), GetHistoryId(history), GetHistoryRegarding(history)))
			Catch ex As Exception
				' A history that fails to add is kept for the log's failed list, and the loop goes
				' on.
				failedHistories.Add(history)
				log.Add(New ValueProvider("Failed: " & ex.Message, "History", GetHistoryId(history), Nothing, GetHistoryRegarding(history)))
			End Try
		Next
		' Both lists are disposed once every source history has been tried.
		ReleaseComponent(sourceList)
		ReleaseComponent(destinationList)
	End Sub

	''' <summary>
	''' With chkCustomEntities checked: copies each custom entity, its fields but the
	''' calculated ones, and its records that match CustomEntityQuery (a filter expression; empty
	''' takes all). With chkDeleteAfterTransferring checked, each copied record leaves the source.
	''' </summary>
	Private Sub CopyCustomEntities(ByVal source As ActFramework, ByVal destination As ActFramework)
		If Not chkCustomEntities.Checked Then Return
		For d = 0 To GetCustomEntityDescriptorCount(source.CustomEntities) - 1
			' Each source descriptor gets its own manager, whose managed entity supplies the name
			' used to match the destination.
			Dim manager As New CustomEntityManager(Of CustomSubEntity)(source.CustomEntities(d))
			Dim entity = GetManagedCustomSubEntity(manager)
			Dim name = CStr(GetCustomEntityDescriptorName(entity))
			' Entities are matched by name. When none matches, a descriptor with the same name,
			' display name, parent and description is created and added.
			Dim target = destination.CustomEntities.Find(Function(c) c.Name = name)
			If target Is Nothing Then
				target = New CustomEntityDescriptor With {.Name = name, .DisplayName = GetCustomEntityDisplayName(entity),
					.ParentEntity = GetCustomEntityParent(entity), .Description = GetCustomEntityDescription(entity)}
				destination.CustomEntities.Add(target)
			End If
			Dim fields = GetMutableEntityFieldDescriptors(manager)
			Dim copiedFields As New List(Of DBFieldDescriptor)()
			For f = 0 To GetReadOnlyCollectionCount(fields) - 1
				Dim field As FieldDescriptor = GetFieldDescriptorAt(fields, f)
				Dim id = GetFieldDescriptorId(field)
				' Calculated fields are logged with their data type and formula display and are
				' kept out of copiedFields, so their record values are not copied either.
				If Not String.IsNullOrEmpty(GetColumnCalcDefinition(field.Column)) Then
					log.Add(New ValueProvider("Calculated, not copied", "Field", id, GetDataTypeEnum(GetColumnDataType(field.Column)), name & "." & field.Name & " = " & CStr(GetColumnCalcDisplay(field.Column))))
					Continue For
				End If
				' Every plain field joins copiedFields, even one the target already has, so record
				' values still move for existing fields.
				copiedFields.Add(field)
				' Only a field whose ID the target lacks is added, with the source ID, name and
				' data type.
				If Not target.Fields.Exists(Function(x) x.Id = id) Then target.AddField(New FieldDescriptor With {.Id = id, .Name = field.Name, .FieldDataType = GetFieldDescriptorDataType(field)})
			Next
			' Logs the number of fields copied. For example, five fields of which one is
			' calculated give 4.
			log.Add(New ValueProvider("Fields copied", "Custom entity", GetDBFieldDescriptorCount(copiedFields), Nothing, name))
			' CustomEntityQuery is passed to GetSubEntities exactly as the dialog left it.
			Dim records = manager.GetSubEntities(CustomEntityQuery)
			For Each record In records
				Dim row = target.Records.NewRow()
				For Each field As FieldDescriptor In copiedFields
					' Values move by field name, and the source column's ordinal is looked up for
					' each field, so the two tables may order their columns differently.
					row(field.Name) = GetDataRowItem(record.Row, record.Row.Table.Columns(field.Name).Ordinal)
				Next
				target.Records.Rows.Add(row)
				' The destination index is the last row after the add; the first record into an
				' empty table logs 0. The label reads "Moved" when the source row is about to be
				' deleted.
				log.Add(New ValueProvider(If(chkDeleteAfterTransferring.Checked, "Moved", "Copied"), "Custom entity record", Nothing, target.Records.Rows.Count - 1, name & ": " & String.Join(", ", row.ItemArray)))
				' The deletion comes after the row is added and logged, so a record whose add
				' throws stays in the source.
				If chkDeleteAfterTransferring.Checked Then DeleteDataRow(record.Row)
			Next
			' AcceptChanges on the source records removes rows marked Deleted and commits any
			' other pending edits. It runs even when nothing was deleted.
			source.CustomEntities(d).Records.AcceptChanges()
			log.Add(New ValueProvider("Records copied", "Custom entity", GetCustomSubEntityListCount(records), Nothing, name))
		Next
	End Sub

	''' <summary>
	''' One entry of the log: what happened, up to four parts (kind, source key, destination key,
	''' name) and when.
	''' </summary>
	Friend Class ValueProvider
		''' <summary>
		''' Set once in the constructor and only read afterwards through the getters below.
		''' </summary>
		Private ReadOnly value, first, second, third, fourth As Object
		''' <summary>
		''' A field initializer runs before the constructor body, so each entry is stamped when it
		''' is created, not when the log file is written.
		''' </summary>
		Private ReadOnly timestamp As DateTimeOffset = DateTimeOffset.Now

		''' <summary>
		''' Only value is required. Parts that are not given stay Nothing, as most calls leave the
		''' destination key or other parts empty.
		''' </summary>
		Friend Sub New(ByVal value As Object, Optional ByVal first As Object = Nothing, Optional ByVal second As Object = Nothing, Optional ByVal third As Object = Nothing, Optional ByVal fourth As Object = Nothing)
			Me.value = value
			Me.first = first
			Me.second = second
			Me.third = third
			Me.fourth = fourth
		End Sub

		Friend Function GetValue() As Object
			Return value
		End Function

		Friend Function GetFirst() As Object
			Return first
		End Function

		Friend Function GetSecond() As Object
			Return second
		End Function

		Friend Function GetThird() As Object
			Return third
		End Function

		Friend Function GetFourth() As Object
			Return fourth
		End Function

		Friend Function GetTimestamp() As DateTimeOffset
			Return timestamp
		End Function
	End Class

End Class
