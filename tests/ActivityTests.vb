''' <summary>
''' Checks that migrating activity series and activities copies their fields, points references at
''' the destination's own objects, and writes tab-separated log lines that pair each source key with
''' its copy's key. Each test fills two databases got with Open, runs Migrate between their paths,
''' and then inspects destination objects it held from before the run, so it depends on Open handing
''' back the same database for a path. The last test turns on per-field updating through the form
''' callback and checks that one bad field drops only its own activity.
''' </summary>
Public Class ActivityTests
    <Fact>
    Public Sub SeriesAndTheirItemsAreCopiedWithTheDestinationsOrganizerAndType()
        Dim source = Open("series-source")
        Dim destination = Open("series-destination")
        ' Two separate "Call" types with the same name let the asserts show that the copy uses the
        ' destination's type, not the source's object.
        Dim sourceCall As New ActivityType With {.Name = "Call"}, destinationCall As New ActivityType With {.Name = "Call"}
        source.Activities.ActivityTypes.Add(sourceCall)
        destination.Activities.ActivityTypes.Add(destinationCall)
        Dim destinationAnn As New CalendarDelegateGrantor With {.Name = "Ann"}
        ' Bob comes before Ann, and the source item's organizer is a different object named Ann,
        ' so only a lookup by name can land on destinationAnn.
        destination.CalendarDelegates.Grantors.AddRange({New CalendarDelegateGrantor With {.Name = "Bob"}, destinationAnn})
        Dim contacts As New ActivityContactCollection From {New ActivityContact()}
        Dim series As New ActivitySeries.ActivitySeries With {.Name = "Onboarding", .IsPrivate = True, .Description = "New clients", .ManagerName = "Bob"}
        series.Items.Add(New ActivitySeries.ActivitySeriesItem With {.AnchorOffset = 2, .AnchorOffsetPeriod = ActivitySeries.AnchorOffsetPeriod.Weeks,
            .Regarding = "Welcome call", .ActivityContacts = contacts, .BannerColor = Color.Red, .Duration = 30, .IsAlarmed = True, .IsNoWeekends = True,
            .IsTimeless = True, .LeadMinutes = 15, .Organizer = New CalendarDelegateGrantor With {.Name = "Ann"}, .Priority = ActivityPriority.High, .Type = sourceCall})
        ' The second item sets only offset and subject, so its expected line shows the defaults:
        ' Days, Color [Empty], zeros, False flags and Low priority.
        series.Items.Add(New ActivitySeries.ActivitySeriesItem With {.AnchorOffset = 3, .Regarding = "Follow-up"})
        source.ActivitySeries.Add(series)
        Dim log = Migrate("series-source", "series-destination")
        Dim copy = Assert.Single(destination.ActivitySeries)
        Assert.Equal("Onboarding True New clients Bob", $"{copy.Name} {copy.IsPrivate} {copy.Description} {copy.ManagerName}")
        ' Each item is flattened to one string so both items are compared in order at once;
        ' BannerColor prints through Color.ToString, which gives "Color [Red]".
        Assert.Equal({"2 Weeks Welcome call Color [Red] 30 True True True 15 High", "3 Days Follow-up Color [Empty] 0 False False False 0 Low"},
            copy.Items.Select(Function(i) $"{i.AnchorOffset} {i.AnchorOffsetPeriod} {i.Regarding} {i.BannerColor} {i.Duration} {i.IsAlarmed} {i.IsNoWeekends} {i.IsTimeless} {i.LeadMinutes} {i.Priority}"))
        ' The copy must hold the very same contacts collection, not an equal copy.
        Assert.Same(contacts, copy.Items(0).ActivityContacts)
        Assert.Same(destinationAnn, copy.Items(0).Organizer)
        Assert.Same(destinationCall, copy.Items(0).Type)
        ' Log columns are source key, copy key, then a label; items are labelled with the series
        ' name and their zero-based index, so the second item reads "Onboarding #1".
        Assert.Contains(series.Key.ToString() & vbTab & copy.Key.ToString() & vbTab & "Onboarding", log)
        Assert.Contains(series.Items(1).Key.ToString() & vbTab & copy.Items(1).Key.ToString() & vbTab & "Onboarding #1", log)
    End Sub

    <Fact>
    Public Sub ActivitiesAreCopiedFieldForFieldWithTheirExceptions()
        Dim source = Open("activities-source")
        Dim destination = Open("activities-destination")
        Dim sourceMeeting As New ActivityType With {.Name = "Meeting"}, destinationMeeting As New ActivityType With {.Name = "Meeting"}
        source.Activities.ActivityTypes.Add(sourceMeeting)
        destination.Activities.ActivityTypes.Add(destinationMeeting)
        Dim ann As New User With {.MyRecord = Guid.NewGuid()}
        destination.Users.Users.Add(ann)
        Dim destinationAnn As New CalendarDelegateGrantor With {.Name = "Ann", .AccessorId = ann.Id}
        destination.CalendarDelegates.Grantors.Add(destinationAnn)
        ' Nearly every copied member is set here, including recurrence, time zone and the cleared,
        ' alarm-cleared and deleted date lists, so Fields compares a fully populated activity.
        Dim recurring As New Activity With {.ActivityId = Guid.NewGuid(), .StartTime = #1/5/2026 9:00:00 AM#, .EndTime = #1/5/2026 10:00:00 AM#,
            .Type = sourceMeeting, .Regarding = "Weekly review", .Details = "Agenda", .Location = "Room 1", .IsPrivate = True,
            .Priority = ActivityPriority.Medium, .BannerColor = Color.Blue, .UseAllDayBanner = True, .RecurSpec = New ActivityRecurSpec(),
            .ActivityTimeZone = New Act.Framework.TimeZone.TimeZoneInfo(), .IsCleared = True, .IsEvent = True, .IsTimeless = True,
            .ActivityContacts = New ActivityContactCollection From {New ActivityContact()}, .Companies = New Companies.CompanyList From {New Companies.Company()},
            .Groups = New Groups.GroupList From {New Groups.Group()}, .Attachment = New SupplementalFiles.Attachment(),
            .ClearedDates = {#1/12/2026#}, .AlarmClearedDates = {#1/19/2026#}, .DeletedDates = {#1/26/2026#}, .StatusExceptions = {New StatusException()}}
        ' The organizer's name differs from destinationAnn's but its AccessorId is Ann's user id,
        ' so the match must go by accessor id; CreateUserId also feeds the Creator log line.
        Dim lunch As New Activity With {.ActivityId = Guid.NewGuid(), .StartTime = #2/1/2026 12:00:00 PM#, .EndTime = #2/1/2026 1:00:00 PM#,
            .Type = sourceMeeting, .Regarding = "Lunch", .CreateUserId = ann.Id, .ScheduledBy = "Ann",
            .Organizer = New CalendarDelegateGrantor With {.Name = "Ann elsewhere", .AccessorId = ann.Id}}
        ' Lunch is added first, yet the copies are expected as recurring then lunch, an order the
        ' Regarding check and the Zip below both rely on.
        source.Activities.Activities.AddRange({lunch, recurring})
        Dim log = Migrate("activities-source", "activities-destination")
        Dim copies = destination.Activities.Activities
        Assert.Equal({"Weekly review", "Lunch"}, copies.Select(Function(c) c.Regarding))
        ' Zip pairs each original with the copy in the same position, each pair being a
        ' two-element array of original and copy.
        For Each pair In {recurring, lunch}.Zip(copies, Function(original, copy) {original, copy})
            Assert.Equal(Fields(pair(0)), Fields(pair(1)))
            Assert.Same(destinationMeeting, pair(1).Type)
            Assert.Contains(pair(0).ActivityId.ToString() & vbTab & pair(1).ActivityId.ToString() & vbTab & pair(0).Regarding, log)
        Next
        ' The recurring activity had no organizer, so its copy gets none.
        Assert.Null(copies(0).Organizer)
        Assert.Same(destinationAnn, copies(1).Organizer)
        ' The copy's record manager is taken from Ann's user id.
        Assert.Equal(ann.Id, copies(1).RecordManagerId)
        ' Creator line columns: label, kind, user id, that user's MyRecord, then the scheduler's
        ' name.
        Assert.Contains("Creator" & vbTab & "User" & vbTab & ann.Id.ToString() & vbTab & ann.MyRecord.ToString() & vbTab & "Ann", log)
        ' The third column of the contact line is empty, between the contact key and the
        ' activity's subject.
        Assert.Contains("Contact" & vbTab & recurring.ActivityContacts(0).Key.ToString() & vbTab & vbTab & "Weekly review", log)
    End Sub

    ''' <summary>
    ''' Returns the members compared copy against original, in a fixed order; Type and Organizer are
    ''' left out because they are checked on their own.
    ''' </summary>
    Private Shared Function Fields(ByVal a As Activity) As Object()
        Return {a.StartTime, a.EndTime, a.Regarding, a.Details, a.Location, a.IsPrivate, a.Priority, a.BannerColor, a.UseAllDayBanner,
            a.OrganizeUserId, a.RecurSpec, a.ActivityTimeZone, a.IsCleared, a.IsEvent, a.IsTimeless, a.CreateUserId, a.ActivityContacts,
            a.Companies, a.Groups, a.Attachment, a.ClearedDates, a.AlarmClearedDates, a.DeletedDates, a.StatusExceptions}
    End Function

    <Fact>
    Public Sub WithUpdateAfterEveryFieldTheFailingFieldIsNamedAndTheRunGoesOn()
        Dim source = Open("failing-source")
        Dim destination = Open("failing-destination")
        Dim sourceCall As New ActivityType With {.Name = "Call"}
        source.Activities.ActivityTypes.Add(sourceCall)
        destination.Activities.ActivityTypes.Add(New ActivityType With {.Name = "Call"})
        ' Fax exists only in the source, so that activity cannot get a destination type, while the
        ' Call activity can.
        source.Activities.Activities.AddRange({New Activity With {.Type = New ActivityType With {.Name = "Fax"}, .Regarding = "Send contract"},
            New Activity With {.Type = sourceCall, .Regarding = "Call back", .Location = "Office"}})
        ' The callback sets form options before the run; here it asks for an update after every
        ' field.
        Dim log = Migrate("failing-source", "failing-destination", Sub(form) form.chkTestUpdateAfterEveryField.Checked = True)
        Dim copy = Assert.Single(destination.Activities.Activities)
        Assert.Equal("Call back Office", copy.Regarding & " " & copy.Location)
        ' With per-field updates the failure names the field and its message, and the activity's
        ' subject is logged separately.
        Assert.Contains("Failed: Field Type: An activity needs an activity type.", log)
        Assert.Contains("Failed activity: Send contract", log)
    End Sub
End Class
