' Stand-in for ClickOnce deployment (System.Deployment), which Mono does not have. Compiled into
' VP2SQL: My.Application.Deployment answers with CurrentVersion, the program's assembly version,
' as a deployed copy does.
Namespace My
    Partial Friend Class MyApplication
        Public Shadows ReadOnly Property Deployment As ClickOnceDeployment
            Get
                Return New ClickOnceDeployment
            End Get
        End Property
    End Class

    Friend Class ClickOnceDeployment
        Public ReadOnly Property CurrentVersion As Version
            Get
                Return GetType(ClickOnceDeployment).Assembly.GetName().Version
            End Get
        End Property
    End Class
End Namespace
