' Stand-in for ClickOnce (System.Deployment.Application), the host that deploys the program: Mono
' has no System.Deployment and ClickOnce can't be had here. The program here is never installed
' through ClickOnce, so IsNetworkDeployed is False, and the members that only a deployed program
' may call refuse with an InvalidOperationException. Only the members that
' frmMain.InstallUpdateSyncWithInfo uses are here.
Namespace Global.System.Deployment.Application

    Public NotInheritable Class ApplicationDeployment

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw NotDeployed()
            End Get
        End Property

        Public Function CheckForDetailedUpdate() As UpdateCheckInfo
            Throw NotDeployed()
        End Function

        Public Sub Update()
            Throw NotDeployed()
        End Sub

        Private Shared Function NotDeployed() As InvalidOperationException
            Return New InvalidOperationException("The application was not installed through ClickOnce.")
        End Function

    End Class

    Public NotInheritable Class UpdateCheckInfo

        Private Sub New()
        End Sub

        Public ReadOnly Property UpdateAvailable As Boolean
        Public ReadOnly Property IsUpdateRequired As Boolean
        Public ReadOnly Property MinimumRequiredVersion As Version

    End Class

    Public Class DeploymentDownloadException
        Inherits SystemException
    End Class

End Namespace
