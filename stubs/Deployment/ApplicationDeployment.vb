' Stand-in for ClickOnce's System.Deployment.Application.ApplicationDeployment (Mono's assembly lacks
' the type): the program is never network deployed, so there is no current deployment.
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
                Throw New InvalidOperationException("Application is not network deployed.")
            End Get
        End Property

        Public ReadOnly Property DataDirectory As String
    End Class

End Namespace
