' ClickOnce の代わり (stand-in): リンクから起動する ClickOnce ランチャー。
' 使い方: mono ClickOnce.exe プログラムのパス "http://…/telriRex.application?typ=1&uid=…&yyyymm=…&svip=…"
Imports System.Reflection
Imports System.Runtime.Hosting

Public Module Launcher

    <STAThread()>
    Public Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ClickOnce.exe PROGRAM LINK")
            Return 2
        End If

        Set_Link(args(1))
        Assembly.LoadFrom(args(0)).EntryPoint.Invoke(Nothing, New Object() {New String() {}})
        Return 0
    End Function

    ''' <summary>
    ''' リンクを現在のドメインの ActivationData(0) として渡す
    ''' </summary>
    Public Sub Set_Link(ByVal a_link As String)
        Dim args As New ActivationArguments(New ApplicationIdentity("telriRex.application"), New String() {a_link})
        ' Mono の SetupInformation は写しを返すため、ドメインの設定そのものを非公開の getSetup() で得る
        Dim getSetup As MethodInfo = GetType(AppDomain).GetMethod("getSetup", BindingFlags.Instance Or BindingFlags.NonPublic)
        CType(getSetup.Invoke(AppDomain.CurrentDomain, Nothing), AppDomainSetup).ActivationArguments = args
    End Sub

End Module
