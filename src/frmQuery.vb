<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmQuery
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MigratorForm1.ReadQueryTextBox casts this field to TextBox, so keep its name and type.
    ''' </summary>
    Friend WithEvents txtQuery As TextBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    Private Sub InitializeComponent()
        txtQuery = New TextBox()
        cmdOK = New Button()
        cmdCancel = New Button()
        SuspendLayout()
        txtQuery.Multiline = True
        txtQuery.ScrollBars = ScrollBars.Vertical
        txtQuery.Bounds = New Rectangle(12, 12, 360, 120)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.Bounds = New Rectangle(216, 142, 75, 23)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.Bounds = New Rectangle(297, 142, 75, 23)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        ClientSize = New Size(384, 177)
        Controls.AddRange(New Control() {txtQuery, cmdOK, cmdCancel})
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Text = "Custom entity query"
        ResumeLayout(False)
        PerformLayout()
    End Sub
End Class
