' Stand-in for the licensing library's licence manager, not the library itself. It stands in
' for a licence server and always refuses: IsActivated is False, whatever Initialize is given.
Namespace DeployLX.Licensing.v5
    Public NotInheritable Class QLicenseManager
        Private Shared ReadOnly Instance As New QLicenseManager()

        Private Sub New()
        End Sub

        Public Shared Function GetInstance() As QLicenseManager
            Return Instance
        End Function

        Public Sub Initialize()
        End Sub

        Public ReadOnly Property IsActivated As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
