''' <summary>
''' Checks the main window: its title, the way each option box enables its own button, and that
''' stored paths fill the path boxes on load.
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub TitleShowsTheProgramAndFrameworkVersions()
        Using form As New MigratorForm1()
            form.Show()
            Dim version = FileVersionInfo.GetVersionInfo(GetType(MigratorForm1).Assembly.Location).FileVersion
            ' The title is built from the assembly's file version and the framework's name and
            ' version.
            Assert.Equal("Migrator4Act " & version & " - Act.Framework 0.1.0-stand-in", form.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EachCheckBoxEnablesItsButton()
        Using form As New MigratorForm1()
            form.Show()
            ' Both buttons start disabled.
            Assert.False(form.cmdCustomEntityQuery.Enabled)
            Assert.False(form.cmdSelectGroups.Enabled)
            form.chkCustomEntities.Checked = True
            Assert.True(form.cmdCustomEntityQuery.Enabled)
            Assert.False(form.cmdSelectGroups.Enabled)
            ' Each box governs only its own button, so checking one never enables the other's.
            form.chkLimitedAccess.Checked = True
            form.chkCustomEntities.Checked = False
            Assert.False(form.cmdCustomEntityQuery.Enabled)
            Assert.True(form.cmdSelectGroups.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StoredPathsComeBackOnLoad()
        ' Values saved under the Paths section are expected back in the path boxes when the form
        ' loads.
        General.WckUZ8LqPt("Paths", "Source", "stored-source")
        General.WckUZ8LqPt("Paths", "Destination", "stored-destination")
        Using form As New MigratorForm1()
            form.Show()
            Assert.Equal("stored-source", form.txtSourcePath.Text)
            Assert.Equal("stored-destination", form.txtDestinationPath.Text)
        End Using
    End Sub
End Class
