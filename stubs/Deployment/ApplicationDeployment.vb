' Stand-in for System.Deployment.Application.ApplicationDeployment, the ClickOnce class that
' SyveTec.AppLauncher asks whether the program was deployed over the network. Mono's
' System.Deployment holds no such class (a TypeLoadException ends the launch), and there is no
' ClickOnce off Windows: a program here is never network-deployed, so it is started from its exe.
' Compiled into SyveTec as source off Windows only, where it takes the place of the framework's
' class; on Windows the real System.Deployment serves.
Namespace Global.System.Deployment.Application

    Friend NotInheritable Class ApplicationDeployment

        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' As the real class outside a ClickOnce deployment: there is no current deployment.
        ''' </summary>
        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidOperationException("The program was not deployed over the network.")
            End Get
        End Property

        Public ReadOnly Property UpdateLocation As Uri
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
