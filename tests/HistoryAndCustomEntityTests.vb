''' <summary>
''' Checks how histories and custom entities reach the destination and what the log records for
''' them. The history test matches on ID and keeps destination records that already exist; the
''' custom entity tests share FillProjects, which puts a three-field, three-record entity into the
''' source database. Through the form callback they switch on custom entities, set a record query
''' and optionally delete what was transferred, and a run with the box unchecked must copy nothing.
''' </summary>
Public Class HistoryAndCustomEntityTests
    <Fact>
    Public Sub HistoriesTheDestinationLacksAreAdded()
        Dim source = Open("histories-source")
        Dim destination = Open("histories-destination")
        ' The destination already has a history with this ID but a different subject, so the match
        ' is by ID and the existing record is left as it was.
        Dim shared1 As New History With {.Regarding = "Sent brochure"}
        source.Histories.Items.AddRange({New History With {.Regarding = "Called"}, shared1, New History With {.Regarding = "Met"}})
        destination.Histories.Items.Add(New History With {.ID = shared1.ID, .Regarding = "Already here"})
        Dim log = Migrate("histories-source", "histories-destination")
        ' Missing histories are appended after the existing one, in source order.
        Assert.Equal({"Already here", "Called", "Met"}, destination.Histories.Items.Select(Function(h) h.Regarding))
        ' Copies keep their source ID.
        Assert.Equal(source.Histories.Items(2).ID, destination.Histories.Items(2).ID)
        Assert.Contains("Copied" & vbTab & "History" & vbTab & source.Histories.Items(0).ID.ToString(), log)
        ' The history already present is neither copied nor logged.
        Assert.DoesNotContain("Sent brochure", log)
    End Sub

    ''' <summary>A source custom entity with a text, a number and a calculated field, and three records.</summary>
    Private Shared Function FillProjects(ByVal path As String) As CustomEntities.CustomEntityDescriptor
        Dim projects As New CustomEntities.CustomEntityDescriptor With {.Name = "Projects", .DisplayName = "Client projects",
            .ParentEntity = CustomEntities.ParentEntity.Company, .Description = "Work for clients"}
        projects.AddField(New Database.FieldDescriptor With {.Name = "Title"})
        projects.AddField(New Database.FieldDescriptor With {.Name = "Budget", .FieldDataType = Database.FieldDataType.Number})
        ' The CalcDefinition makes Tax a calculated field, which is kept out of the copy and
        ' logged instead.
        projects.AddField(New Database.FieldDescriptor With {.Name = "Tax", .FieldDataType = Database.FieldDataType.Number,
            .Column = New MetaData.Column With {.CalcDefinition = "Budget * 0.2", .CalcDisplay = "20% of the budget"}})
        ' Rows give only Title and Budget; Tax is never filled.
        projects.Records.Rows.Add("Roof", 100D)
        projects.Records.Rows.Add("Garden", 50D)
        projects.Records.Rows.Add("Attic", 70D)
        ' AcceptChanges leaves every row Unchanged before the run.
        projects.Records.AcceptChanges()
        Open(path).CustomEntities.Add(projects)
        Return projects
    End Function

    <Fact>
    Public Sub CustomEntityRecordsMatchingTheQueryAreCopiedWithoutCalculatedFields()
        Dim projects = FillProjects("entities-source")
        Dim log = Migrate("entities-source", "entities-destination", Sub(form)
                                                                         form.chkCustomEntities.Checked = True
                                                                         ' The query filters on field values: Budget > 60
                                                                         ' keeps Roof (100) and Attic (70) and drops Garden
                                                                         ' (50).
                                                                         form.CustomEntityQuery = "Budget > 60"
                                                                     End Sub)
        Dim copy = Assert.Single(Open("entities-destination").CustomEntities)
        Assert.Equal("Client projects Company Work for clients", $"{copy.DisplayName} {copy.ParentEntity} {copy.Description}")
        ' Only the first two fields arrive, keeping their source Ids, names and data types.
        Assert.Equal(projects.Fields.Take(2).Select(Function(f) $"{f.Id} {f.Name} {f.FieldDataType}"), copy.Fields.Select(Function(f) $"{f.Id} {f.Name} {f.FieldDataType}"))
        ' Rows are sorted as text because the copy order is not asserted.
        Assert.Equal({"Attic 70", "Roof 100"}, From row In copy.Records.AsEnumerable() Select text = $"{row(0)} {row(1)}" Order By text)
        ' Without deletion the source keeps all three records.
        Assert.Equal(3, projects.Records.Rows.Count)
        ' Calculated field line: status, kind, field Id, a type column, then entity, field name
        ' and the calculation's display text.
        Assert.Contains("Calculated, not copied" & vbTab & "Field" & vbTab & projects.Fields(2).Id.ToString() & vbTab & "Character" & vbTab & "Projects.Tax = 20% of the budget", log)
        ' The index column may be 0 or 1 because the order of the copied records is not fixed.
        Assert.Matches("\tCopied\tCustom entity record\t\t[01]\tProjects: Attic, 70", log)
        Assert.DoesNotContain("Garden", log)
        ' Summary line counts the copied records: two of the three.
        Assert.Contains("Records copied" & vbTab & "Custom entity" & vbTab & "2", log)
    End Sub

    <Fact>
    Public Sub DeleteAfterTransferringRemovesExactlyTheCopiedRecords()
        Dim projects = FillProjects("moved-source")
        Migrate("moved-source", "moved-destination", Sub(form)
                                                         form.chkCustomEntities.Checked = True
                                                         form.chkDeleteAfterTransferring.Checked = True
                                                         ' This query selects Roof and Attic, so only Garden
                                                         ' is left uncopied.
                                                         form.CustomEntityQuery = "Title <> 'Garden'"
                                                     End Sub)
        ' Deletion removes exactly the copied records, leaving Garden alone in the source.
        Assert.Equal({"Garden"}, From row In projects.Records.AsEnumerable() Select row("Title"))
        Assert.Equal(2, Open("moved-destination").CustomEntities(0).Records.Rows.Count)
    End Sub

    <Fact>
    Public Sub NothingIsCopiedWithCustomEntitiesUnchecked()
        FillProjects("unchecked-source")
        Migrate("unchecked-source", "unchecked-destination")
        ' The custom entities box starts unchecked, so by default no entity is created.
        Assert.Empty(Open("unchecked-destination").CustomEntities)
    End Sub
End Class
