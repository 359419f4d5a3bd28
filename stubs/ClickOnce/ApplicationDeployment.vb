' ClickOnce の代わり (stand-in): このマシンには ClickOnce 配置がないため、
' ランチャー (Launcher.vb) がドメインに渡したリンクの有無で配置済みかを答える。
Namespace System.Deployment.Application

    Public NotInheritable Class ApplicationDeployment

        ''' <summary>
        ''' リンクから起動された (ActivationArguments がある) 場合 True
        ''' </summary>
        Public Shared ReadOnly Property IsNetworkDeployed() As Boolean
            Get
                Return AppDomain.CurrentDomain.SetupInformation.ActivationArguments IsNot Nothing
            End Get
        End Property

    End Class

End Namespace
