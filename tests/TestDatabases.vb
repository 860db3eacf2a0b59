''' <summary>
''' Opens in-memory databases through the SDK stand-in and runs the migration between them.
''' </summary>
Friend Module TestDatabases
    Friend Function Open(ByVal path As String) As ActFramework
        Dim framework As New ActFramework()
        framework.LogOn(path)
        Return framework
    End Function

    ''' <summary>Runs the migration from source to destination and returns the log.</summary>
    Friend Function Migrate(ByVal source As String, ByVal destination As String, Optional ByVal setUp As Action(Of MigratorForm1) = Nothing) As String
        Using form As New MigratorForm1()
            form.txtSourcePath.Text = source
            form.txtDestinationPath.Text = destination
            If setUp IsNot Nothing Then setUp(form)
            Assert.Null(form.Migrate())
            Return File.ReadAllText(MigratorForm1.LogPath)
        End Using
    End Function
End Module
