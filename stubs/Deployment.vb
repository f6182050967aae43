' STAND-IN for ClickOnce's My.Application.Deployment (System.Deployment.Application.ApplicationDeployment),
' which Mono lacks: CurrentVersion reports the program's own assembly version.
Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Shadows the ClickOnce Deployment of the application base.
        ''' </summary>
        Public Shadows ReadOnly Property Deployment As ApplicationDeployment
            Get
                Return New ApplicationDeployment
            End Get
        End Property

        Public Class ApplicationDeployment
            Public ReadOnly Property CurrentVersion As Version
                Get
                    Return GetType(MyApplication).Assembly.GetName().Version
                End Get
            End Property
        End Class
    End Class
End Namespace
