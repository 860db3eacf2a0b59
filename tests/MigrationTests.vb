''' <summary>
''' Checks the run itself: refusal when a path is empty, pick lists, history types and activity type
''' images carried into the destination, and the shape of the log file. Each run test fills source
''' and destination through Open, calls Migrate, then inspects the destination and the returned log
''' text.
''' </summary>
Public Class MigrationTests
    <Fact>
    Public Sub EmptyPathIsRefusedBeforeAnythingRuns()
        ' The log is seeded so the test can tell whether the run rewrote it.
        File.WriteAllText(MigratorForm1.LogPath, "previous log")
        Using form As New MigratorForm1()
            ' The destination path stays empty, so Migrate returns a refusal and must not touch
            ' the log.
            form.txtSourcePath.Text = "refused-source"
            Assert.NotNull(form.Migrate())
        End Using
        Assert.Equal("previous log", File.ReadAllText(MigratorForm1.LogPath))
    End Sub

    <Fact>
    Public Sub PickListItemsTheDestinationLacksAreAdded()
        Dim source = Open("picklists-source")
        Dim destination = Open("picklists-destination")
        Dim sourceList As New PickList With {.Name = "Country"}
        For Each value In {"France", "Spain", "Italy"}
            sourceList.Items.Add(New PickListItem(value, value & " description"))
        Next
        source.PickLists.Add(sourceList)
        Dim target As New PickList With {.Name = "Country"}
        ' The destination already holds Spain with its own description, which must survive.
        target.Items.Add(New PickListItem("Spain", "kept"))
        destination.PickLists.Add(target)
        Dim log = Migrate("picklists-source", "picklists-destination")
        ' Missing items are appended in source order after the existing one.
        Assert.Equal({"Spain", "France", "Italy"}, From item As PickListItem In target.Items Select item.Value)
        Assert.Equal("kept", target.Items(0).Description)
        Assert.Equal("Italy description", target.Items(2).Description)
        ' Italy sits at index 2 in both lists, so both index columns read 2.
        Assert.Contains("Pick list item" & vbTab & "2" & vbTab & "2" & vbTab & "Country: Italy", log)
    End Sub

    <Fact>
    Public Sub CustomHistoryTypesReachTheDestination()
        Dim source = Open("historytypes-source")
        ' Visit sets every member; Letter keeps the defaults, which the asserts show as NotCleared
        ' and False.
        source.Histories.HistoryTypes.Add(New HistoryType With {.Name = "Visit", .Description = "On site", .ClearType = HistoryClearType.Cleared, .IsDefault = True})
        source.Histories.HistoryTypes.Add(New HistoryType With {.Name = "Letter", .Description = "By post"})
        Dim log = Migrate("historytypes-source", "historytypes-destination")
        Dim types = Open("historytypes-destination").Histories.HistoryTypes
        Assert.Equal({"Visit On site Cleared True", "Letter By post NotCleared False"},
            types.Select(Function(t) $"{t.Name} {t.Description} {t.ClearType} {t.IsDefault}"))
        ' The default history type is marked "(default)" in the log.
        Assert.Contains("Visit: On site (default)", log)
    End Sub

    <Fact>
    Public Sub ActiveTypeImagesGoOntoTheDestinationTypesOfTheSameName()
        Dim source = Open("types-source")
        Dim destination = Open("types-destination")
        Dim call1 As New Bitmap(1, 1), meeting As New Bitmap(2, 2), todo As New Bitmap(3, 3)
        ' To-do is inactive, so its image is not carried over, and Fax has no destination type, so
        ' it is logged as missing with its id 4.
        source.Activities.ActivityTypes.AddRange({New ActivityType With {.Name = "Call", .Image = call1, .ActivityTypeId = 1},
            New ActivityType With {.Name = "Meeting", .Image = meeting, .ActivityTypeId = 2},
            New ActivityType With {.Name = "To-do", .Image = todo, .IsActive = False},
            New ActivityType With {.Name = "Fax", .ActivityTypeId = 4}})
        ' The destination lists its types in another order, so images must be matched by name.
        destination.Activities.ActivityTypes.AddRange({New ActivityType With {.Name = "Meeting"}, New ActivityType With {.Name = "Call"},
            New ActivityType With {.Name = "To-do"}})
        Dim log = Migrate("types-source", "types-destination")
        Assert.Same(call1, destination.Activities.GetActivityType("Call").Image)
        Assert.Same(meeting, destination.Activities.GetActivityType("Meeting").Image)
        Assert.Null(destination.Activities.GetActivityType("To-do").Image)
        Assert.Contains("Missing in the destination" & vbTab & "Activity type" & vbTab & "4" & vbTab & vbTab & "Fax", log)
    End Sub

    <Fact>
    Public Sub LogListsTheOptionsTheEntriesAndTheTimeTaken()
        Open("log-source").PickLists.Add(New PickList With {.Name = "Region"})
        Dim window As MigratorForm1 = Nothing
        Dim log = Migrate("log-source", "log-destination", Sub(form)
                                                               window = form
                                                               form.chkTeams.Checked = True
                                                               form.chkDisableContactDedupe.Checked = True
                                                           End Sub)
        ' Splitting on both line endings and dropping empty entries makes the line indices hold
        ' either way.
        Dim lines = log.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("Options: Teams, Disable contact dedupe", lines(0))
        ' Each entry starts with a timestamp, followed by the tab-separated columns.
        Dim entry = lines(1).Split(CChar(vbTab))
        Assert.True(DateTimeOffset.Parse(entry(0)) > DateTimeOffset.Now.AddMinutes(-1))
        Assert.Equal({"Missing in the destination", "Pick list", "", "", "Region"}, entry.Skip(1))
        ' The pattern accepts either decimal separator and an exponent in the seconds figure.
        Assert.Matches("^Time taken: [0-9.,E-]+ s$", lines.Last())
        Assert.Equal("The log is in " & MigratorForm1.LogPath, window.lblLog.Text)
    End Sub
End Class
