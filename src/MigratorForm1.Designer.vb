<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MigratorForm1
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then DisposeResource(components)
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        SetSourceDatabaseLabel(Me, New Label())
        SetSourcePathTextBox(Me, New TextBox())
        SetBrowseSourceButton(Me, New Button())
        SetDestinationPathTextBox(Me, New TextBox())
        SetBrowseDestinationButton(Me, New Button())
        lblDestinationDatabase = New Label()
        chkCustomEntities = New CheckBox()
        cmdCustomEntityQuery = New Button()
        chkLimitedAccess = New CheckBox()
        cmdSelectGroups = New Button()
        chkTestUpdateAfterEveryField = New CheckBox()
        chkTeams = New CheckBox()
        chkDeleteAfterTransferring = New CheckBox()
        chkDisableContactDedupe = New CheckBox()
        cmdMigrate = New Button()
        cmdClose = New Button()
        lblLog = New Label()
        SuspendLayout()
        lblSourceDatabase.Text = "Source database"
        lblSourceDatabase.Bounds = New Rectangle(12, 15, 130, 20)
        txtSourcePath.Bounds = New Rectangle(148, 12, 300, 20)
        cmdBrowseSource.Text = "..."
        cmdBrowseSource.Bounds = New Rectangle(454, 10, 30, 23)
        lblDestinationDatabase.Text = "Destination database"
        lblDestinationDatabase.Bounds = New Rectangle(12, 44, 130, 20)
        txtDestinationPath.Bounds = New Rectangle(148, 41, 300, 20)
        cmdBrowseDestination.Text = "..."
        cmdBrowseDestination.Bounds = New Rectangle(454, 39, 30, 23)
        chkCustomEntities.Text = "Custom entities"
        chkCustomEntities.Bounds = New Rectangle(12, 74, 200, 20)
        cmdCustomEntityQuery.Text = "Query..."
        cmdCustomEntityQuery.Bounds = New Rectangle(218, 72, 110, 23)
        chkLimitedAccess.Text = "Limited access"
        chkLimitedAccess.Bounds = New Rectangle(12, 102, 200, 20)
        cmdSelectGroups.Text = "Select groups..."
        cmdSelectGroups.Bounds = New Rectangle(218, 100, 110, 23)
        chkTestUpdateAfterEveryField.Text = "Test update after every field"
        chkTestUpdateAfterEveryField.Bounds = New Rectangle(12, 130, 230, 20)
        chkTeams.Text = "Teams"
        chkTeams.Bounds = New Rectangle(12, 156, 230, 20)
        chkDeleteAfterTransferring.Text = "Delete after transferring"
        chkDeleteAfterTransferring.Bounds = New Rectangle(250, 130, 230, 20)
        chkDisableContactDedupe.Text = "Disable contact dedupe"
        chkDisableContactDedupe.Bounds = New Rectangle(250, 156, 230, 20)
        cmdMigrate.Text = "Migrate"
        cmdMigrate.Bounds = New Rectangle(328, 190, 75, 23)
        cmdClose.Text = "Close"
        cmdClose.Bounds = New Rectangle(409, 190, 75, 23)
        lblLog.Bounds = New Rectangle(12, 222, 472, 20)
        ClientSize = New Size(496, 250)
        Controls.AddRange(New Control() {lblSourceDatabase, txtSourcePath, cmdBrowseSource, lblDestinationDatabase, txtDestinationPath,
            cmdBrowseDestination, chkCustomEntities, cmdCustomEntityQuery, chkLimitedAccess, cmdSelectGroups, chkTestUpdateAfterEveryField,
            chkTeams, chkDeleteAfterTransferring, chkDisableContactDedupe, cmdMigrate, cmdClose, lblLog})
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblSourceDatabase As Label
    Friend WithEvents txtSourcePath As TextBox
    Friend WithEvents cmdBrowseSource As Button
    Friend WithEvents lblDestinationDatabase As Label
    Friend WithEvents txtDestinationPath As TextBox
    Friend WithEvents cmdBrowseDestination As Button
    Friend WithEvents chkCustomEntities As CheckBox
    Friend WithEvents cmdCustomEntityQuery As Button
    Friend WithEvents chkLimitedAccess As CheckBox
    Friend WithEvents cmdSelectGroups As Button
    Friend WithEvents chkTestUpdateAfterEveryField As CheckBox
    Friend WithEvents chkTeams As CheckBox
    Friend WithEvents chkDeleteAfterTransferring As CheckBox
    Friend WithEvents chkDisableContactDedupe As CheckBox
    Friend WithEvents cmdMigrate As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents lblLog As Label
End Class
