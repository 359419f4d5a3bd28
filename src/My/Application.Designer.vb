Namespace My

    ' 既定のインスタンス Form1 をメインフォームとして起動する
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.telriRex.Form1
        End Sub

    End Class

End Namespace
